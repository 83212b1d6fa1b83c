' Serves the edit form for one UploadFiles record. The outer page builds the inner page object,
' runs its security and loading step, then its main step, and disposes it on unload. The inner
' page reads the key from the query string. On a post back it loads and checks the posted fields
' and the uploaded file, then either shows the stored record again or writes the changes and
' redirects to the return URL. Status text is carried between requests in three session entries:
' the message setters append to them and ShowMessage clears them once printed. Page_Terminate
' closes the connection and table objects and does any redirect, and the early exits here all go
' through it.
Imports System.Data
Imports System.Data.Common
Imports System.Data.SqlClient
Imports System.Collections
Imports System.Collections.Specialized
Imports System.Web

Partial Public Class UploadFilesedit
    Inherits AspNetMaker9_Travel_System_Centralized

    ''' <summary>
    ''' Inner page object for this request, created in Page_Load and disposed in Page_Unload.
    ''' </summary>
    Public UploadFiles_edit As cUploadFiles_edit

    '
    ' Page Load event.
    '
    Protected Sub Page_Load(ByVal sender As Object, ByVal e As System.EventArgs)
        ' The order matters. The constructor binds the parent page, the table objects and the
        ' connection. CurrentPage is set before Page_Init so that shared helpers see this page.
        ' Page_Init may redirect to the login or list page before Page_Main runs. Buffering is
        ' switched on so that Page_Terminate can clear output already written before it redirects.
        UploadFiles_edit = New cUploadFiles_edit(Me)
        CurrentPage = UploadFiles_edit
        UploadFiles_edit.Page_Init()
        Response.Buffer = True
        ew_Header(False)
        UploadFiles_edit.Page_Main()
    End Sub

    '
    ' Page Unload event.
    '
    Protected Sub Page_Unload(ByVal sender As Object, ByVal e As System.EventArgs)
        ' The inner object may never have been created, for example when the request ended early,
        ' so it is disposed only if present.
        If Not UploadFiles_edit Is Nothing Then
            UploadFiles_edit.Dispose()
        End If
    End Sub

    ' Page class
    Public Class cUploadFiles_edit
        Inherits AspNetMakerPage
        Implements IDisposable

        ''' <summary>
        ''' Scratch fields for RenderRow's lookups. drWrk holds each lookup reader in turn and is
        ''' released through Conn.CloseTempDataReader.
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

        ''' <summary>
        ''' Text handed to Page_DataRendering and Page_DataRendered; an empty value prints nothing.
        ''' </summary>
        Public PageHeader As String = ""
        Public PageFooter As String = ""
        Public DbMasterFilter As String
        Public DbDetailFilter As String

        ' Message
        Public Property Message() As String
            Get
                ' Returns the raw session value. The setter appends rather than replaces, so
                ' messages set during a request pile up until ShowMessage prints and clears them.
                Return ew_Session("Travel_System_Centralized_Message")
            End Get
            Set(ByVal v As String)
                ' ew_AddMessage adds v to the existing text in msg, which is then written back to
                ' the same session entry.
                Dim msg As String = Convert.ToString(ew_Session("Travel_System_Centralized_Message"))
                ew_AddMessage(msg, v)
                ew_Session("Travel_System_Centralized_Message") = msg
            End Set
        End Property

        ' Failure message
        Public Property FailureMessage() As String
            Get
                ' Same append-and-store pattern as Message, kept in the failure session entry.
                Return ew_Session("Travel_System_Centralized_Failure_Message")
            End Get
            Set(ByVal v As String)
                ' Appends the new failure text to what is already stored, so validation errors and
                ' update errors from one request are shown together.
                Dim msg As String = Convert.ToString(ew_Session("Travel_System_Centralized_Failure_Message"))
                ew_AddMessage(msg, v)
                ew_Session("Travel_System_Centralized_Failure_Message") = msg
            End Set
        End Property

        ' Success message
        Public Property SuccessMessage() As String
            Get
                ' Same append-and-store pattern as Message, kept in the success session entry;
                ' Page_Main sets it before redirecting so the next page can show it.
                Return ew_Session("Travel_System_Centralized_Success_Message")
            End Get
            Set(ByVal v As String)
                ' Appends to the stored success text instead of overwriting it.
                Dim msg As String = Convert.ToString(ew_Session("Travel_System_Centralized_Success_Message"))
                ew_AddMessage(msg, v)
                ew_Session("Travel_System_Centralized_Success_Message") = msg
            End Set
        End Property

        '
        ' Show message
        '
        Sub ShowMessage()
            ' The three kinds are handled in a fixed order: general, then success, then failure.
            ' Each gets its own CSS class. Message_Showing may change or blank the text first, and
            ' a session entry is cleared only when its text was actually printed.
            Dim sMessage As String = Message
            Message_Showing(sMessage, "")
            If ew_NotEmpty(sMessage) Then ' Note: Message showing event sets Message to "" to cancel default session message
                ew_Write("<p class=""ewMessage"">" & sMessage & "</p>")
                ew_Session("Travel_System_Centralized_Message") = "" ' Clear message in Session
            End If
            sMessage = SuccessMessage
            Message_Showing(sMessage, "success")
            If ew_NotEmpty(sMessage) Then ' Note: Message showing event sets Message to "" to cancel default session message
                ew_Write("<p class=""ewSuccessMessage"">" & sMessage & "</p>")
                ew_Session("Travel_System_Centralized_Success_Message") = "" ' Clear message in Session
            End If
            sMessage = FailureMessage
            Message_Showing(sMessage, "failure")
            If ew_NotEmpty(sMessage) Then ' Note: Message showing event sets Message to "" to cancel default session message
                ew_Write("<p class=""ewErrorMessage"">" & sMessage & "</p>")
                ew_Session("Travel_System_Centralized_Failure_Message") = "" ' Clear message in Session
            End If
        End Sub

        ' Page URL
        Public ReadOnly Property PageUrl() As String
            Get
                ' The URL always ends in "?" or "&", so callers can append parameters directly.
                ' With tokens on and a TableVar of X it becomes the current page name followed by
                ' "?t=X&".
                Dim sUrl As String = ew_CurrentPage() & "?"
                If UploadFiles.UseTokenInUrl Then sUrl = sUrl & "t=" & UploadFiles.TableVar & "&"
                Return sUrl
            End Get
        End Property

        ' Show Page Header
        Sub ShowPageHeader()
            ' Page_DataRendering may rewrite the header before it is printed; nothing is written
            ' if it ends up empty.
            Dim sHeader As String = PageHeader
            Page_DataRendering(sHeader)
            If ew_NotEmpty(sHeader) Then ' Header exists, display
                ew_Write("<p class=""aspnetmaker"">" & sHeader & "</p>")
            End If
        End Sub

        ' Show Page Footer
        Sub ShowPageFooter()
            ' Page_DataRendered may rewrite the footer; nothing is written if it ends up empty.
            Dim sFooter As String = PageFooter
            Page_DataRendered(sFooter)
            If ew_NotEmpty(sFooter) Then ' Footer exists, display
                ew_Write("<p class=""aspnetmaker"">" & sFooter & "</p>")
            End If
        End Sub

        ' Validate page request
        Function IsPageRequest() As Boolean
            ' With URL tokens on, a request counts as valid only if its "t" value equals TableVar.
            ' A non-empty query-string "t" overrides the posted one, and with neither present the
            ' result is False. With tokens off every request passes.
            If UploadFiles.UseTokenInUrl Then
                Dim bValidRequest As Boolean = False
                If Not ObjForm Is Nothing Then
                    bValidRequest = (UploadFiles.TableVar = ObjForm.GetValue("t"))
                End If
                If ew_Get("t") <> "" Then
                    bValidRequest = (UploadFiles.TableVar = ew_Get("t"))
                End If
                Return bValidRequest
            Else
                Return True
            End If
        End Function

        ' ASP.NET page object
        Public ReadOnly Property AspNetPage() As UploadFilesedit
            Get
                ' The parent page was stored as the base type, so it is cast back to this page
                ' class.
                Return CType(m_ParentPage, UploadFilesedit)
            End Get
        End Property

        ' Table
        Public Property UploadFiles() As cUploadFiles
            Get
                ' The table object lives on the parent page, so the outer page and this object
                ' share one instance. This is also why the constructor only creates it when it is
                ' missing.
                Return ParentPage.UploadFiles
            End Get
            Set(ByVal v As cUploadFiles)
                ParentPage.UploadFiles = v
            End Set
        End Property

        ' Users
        Public Property Users() As cUsers
            Get
                ' Like UploadFiles, this is kept on the parent page and shared with it.
                Return ParentPage.Users
            End Get
            Set(ByVal v As cUsers)
                ParentPage.Users = v
            End Set
        End Property

        '
        ' Page class constructor.
        '
        Sub New(ByRef APage As AspNetMaker9_Travel_System_Centralized)
            ' Binds this object to the hosting page and records its page ID and names for the
            ' shared base code.
            m_ParentPage = APage
            m_Page = Me
            m_PageID = "edit"
            m_PageObjName = "UploadFiles_edit"
            m_PageObjTypeName = "cUploadFiles_edit"

            ' Language
            If Language Is Nothing Then
                ' The language object is created once and reused if it already exists.
                Language = New cLanguage(Me)
            End If

            ' Table object (UploadFiles)
            If UploadFiles Is Nothing Then
                ' Created only if the parent page holds no UploadFiles object yet.
                UploadFiles = New cUploadFiles(Me)
            End If

            ' Table object (Users)
            If Users Is Nothing Then
                ' Users is needed as well; created only if the parent page has none.
                Users = New cUsers(Me)
            End If

            ' Initialize table object
            m_TableName = "UploadFiles"
            ' m_Table and CurrentTable both point at UploadFiles, so shared helpers that work on
            ' the current table act on this one.
            m_Table = UploadFiles
            CurrentTable = UploadFiles

            ' Initialize common object
            If Me.Conn Is Nothing Then Me.Conn = New cConnection()
        End Sub

        '
        '  Page_Init
        '
        Public Sub Page_Init()

            ' Security
            Security = New cAdvancedSecurity(Me)
            ' An automatic login is tried first. If the user is still not logged in, the current
            ' URL is saved so login can return here, and Page_Terminate redirects.
            ' Response.Redirect ends the request, so the later steps do not run.
            If Not Security.IsLoggedIn() Then Security.AutoLogin()
            If Not Security.IsLoggedIn() Then
                Security.SaveLastUrl()
                Page_Terminate("login.aspx")
            End If
            ' Permissions for this table are loaded between the Loading and Loaded events, and the
            ' login check is then repeated.
            Security.TablePermission_Loading()
            Security.LoadCurrentUserLevel(TableName)
            Security.TablePermission_Loaded()
            If Not Security.IsLoggedIn() Then
                Security.SaveLastUrl()
                Page_Terminate("login.aspx")
            End If
            ' Users without edit permission for this table are sent to the list page instead.
            If Not Security.CanEdit Then
                Security.SaveLastUrl()
                Page_Terminate("UploadFileslist.aspx")
            End If
            Security.UserID_Loading()
            ' The user ID is loaded only for a logged-in user, between its Loading and Loaded
            ' events.
            If Security.IsLoggedIn() Then Security.LoadUserID()
            Security.UserID_Loaded()

            ' Create form object
            ObjForm = New cFormObj()

            ' Page Load event
            ParentPage.Page_Loading()
            ' The Page_Load hook runs last, after ObjForm exists, so it can read the posted
            ' values.
            Page_Load()
        End Sub

        '
        '  Page unload
        '
        Public Sub Dispose() Implements IDisposable.Dispose
            ' Cleanup goes through Page_Terminate with an empty URL, so everything is released but
            ' no redirect happens.
            Page_Terminate("")
        End Sub

        '
        '  Page terminate
        '
        Public Sub Page_Terminate(ByVal url As String)
            ' Steps run in this order: the unload events; Page_Redirecting, which may change the
            ' target URL; disposal of the connection and both table objects; and finally the
            ' redirect, if the URL is non-empty.
            Page_Unload()
            ParentPage.Page_Unloaded()

            ' Page Redirecting event
            Dim sRedirectUrl As String = url
            Page_Redirecting(sRedirectUrl)

            ' Close connection
            Me.Conn.Dispose()
            UploadFiles.Dispose()
            Users.Dispose()

            ' Go to URL if specified
            If ew_NotEmpty(sRedirectUrl) Then
                ' Clearing the buffered response drops any HTML already written, so only the
                ' redirect is sent.
                HttpContext.Current.Response.Clear()
                HttpContext.Current.Response.Redirect(sRedirectUrl)
            End If
        End Sub

        '
        ' Page Main
        '
        Public Sub Page_Main()

            ' Get key from querystring
            If ew_Get("UploadID") <> "" Then
                ' The record key comes from the query string. On a post back LoadFormValues also
                ' reads x_UploadID from the form.
                UploadFiles.UploadID.QueryStringValue = ew_Get("UploadID")
            End If

            ' Process form if post back
            If ObjForm.GetValue("a_edit") <> "" Then
                ' A non-empty a_edit marks a post back. If validation fails, the action is cleared
                ' so that the Select Case below matches nothing. The form is then shown again with
                ' the posted values laid over the stored row, and the errors appear as the failure
                ' message.
                UploadFiles.CurrentAction = ObjForm.GetValue("a_edit") ' Get action code
                LoadFormValues() ' Get form values
                If Not ValidateForm() Then
                    UploadFiles.CurrentAction = "" ' Form error, reset action
                    FailureMessage = gsFormError
                    UploadFiles.EventCancelled = True
                    RestoreFormValues()
                End If
            Else
                ' The first request, with no post, always displays the stored record.
                UploadFiles.CurrentAction = "I" ' Display blank record
            End If

            ' Validate key
            If ew_Empty(UploadFiles.UploadID.CurrentValue) Then
                ' Without a key there is no record to edit, so the user goes back to the list
                ' page.
                Page_Terminate("UploadFileslist.aspx") ' Invalid key, return to list
            End If

            ' Perform action based on action code
            Select Case UploadFiles.CurrentAction
                Case "I" ' Display
                    ' Display: if the key matches no row, the "no record" text is stored in the
                    ' session and shown on the list page after the redirect.
                    If Not LoadRow() Then ' Load record based on key
                        FailureMessage = Language.Phrase("NoRecord") ' No record found
                        Page_Terminate("UploadFileslist.aspx") ' No matching record, return to list
                    End If
                Case "U" ' Update
                    ' Update: on success the message is stored in the session and the user is sent
                    ' to ReturnUrl. On failure the posted values are laid over the stored row
                    ' again, and EditRow's failure text is shown on this page.
                    UploadFiles.SendEmail = True ' Send email on update success
                    If EditRow() Then ' Update record based on key
                        SuccessMessage = Language.Phrase("UpdateSuccess") ' Update success
                        Dim sReturnUrl As String = UploadFiles.ReturnUrl
                        Page_Terminate(sReturnUrl) ' Return to caller
                    Else
                        UploadFiles.EventCancelled = True
                        RestoreFormValues() ' Restore form values if update failed
                    End If
            End Select

            ' Render the record
            UploadFiles.RowType = EW_ROWTYPE_EDIT ' Render as Edit
            ' Every path that reaches this point renders in edit mode, so RenderRow takes its edit
            ' branch.
            UploadFiles.ResetAttrs()
            RenderRow()
        End Sub

        '
        ' Get upload files
        '
        Sub GetUploadFiles()
            ' Works out the upload state for this post. The stored database value is always
            ' restored from the session. On a confirm page the upload itself comes from the
            ' session. Otherwise the file is read from the posted form and saved to the session,
            ' and its file name becomes zUpload's current value.
            Dim bConfirmPage As Boolean

            ' Get upload data
            Dim idx As Integer = ObjForm.Index
            ' a_confirm is always read at form index 0. The previous index is then restored so
            ' that later form reads are unaffected.
            ObjForm.Index = 0
            bConfirmPage = ew_NotEmpty(ObjForm.GetValue("a_confirm"))
            ObjForm.Index = idx
            ' The upload uses the same form index as ObjForm, so it reads the matching posted
            ' file.
            UploadFiles.zUpload.Upload.Index = ObjForm.Index
            UploadFiles.zUpload.Upload.RestoreDbFromSession()
            If bConfirmPage Then
                UploadFiles.zUpload.Upload.RestoreFromSession()
            Else
                UploadFiles.zUpload.Upload.SetForm(ObjForm)
                ' The Then branch is empty on purpose: a successful upload just carries on to the
                ' session save below.
                If UploadFiles.zUpload.Upload.UploadFile() Then
                Else ' Upload error
                    ' If the upload fails, its message is written out, the page is torn down, and
                    ' the request is ended with ew_End.
                    ew_Write(UploadFiles.zUpload.Upload.Message)
                    Page_Terminate("")
                    ew_End()
                End If
                UploadFiles.zUpload.Upload.SaveToSession()
                UploadFiles.zUpload.CurrentValue = UploadFiles.zUpload.Upload.FileName
            End If
        End Sub

        '
        ' Load form values
        '
        Sub LoadFormValues()

            ' Load upload files
            GetUploadFiles()
            ' Fields flagged FldIsDetailKey keep their current value and are not taken from the
            ' form. Every other field takes its posted x_ value.
            If Not UploadFiles.CompanyID.FldIsDetailKey Then UploadFiles.CompanyID.FormValue = ObjForm.GetValue("x_CompanyID")
            If Not UploadFiles.Title.FldIsDetailKey Then UploadFiles.Title.FormValue = ObjForm.GetValue("x_Title")
            If Not UploadFiles.UserID_Add.FldIsDetailKey Then UploadFiles.UserID_Add.FormValue = ObjForm.GetValue("x_UserID_Add")
            If Not UploadFiles.Date_Add.FldIsDetailKey Then
                UploadFiles.Date_Add.FormValue = ObjForm.GetValue("x_Date_Add")
                ' The date is converted back from display format only when the field was actually
                ' posted. Format code 11 is the same code RenderRow uses to format it, so the
                ' value round-trips.
                If ObjForm.HasValue("x_Date_Add") Then UploadFiles.Date_Add.CurrentValue = ew_UnformatDateTime(UploadFiles.Date_Add.CurrentValue, 11)
            End If
            If Not UploadFiles.UserID_Edit.FldIsDetailKey Then UploadFiles.UserID_Edit.FormValue = ObjForm.GetValue("x_UserID_Edit")
            If Not UploadFiles.Date_Edit.FldIsDetailKey Then
                UploadFiles.Date_Edit.FormValue = ObjForm.GetValue("x_Date_Edit")
                ' Same conversion as Date_Add, using the same format code.
                If ObjForm.HasValue("x_Date_Edit") Then UploadFiles.Date_Edit.CurrentValue = ew_UnformatDateTime(UploadFiles.Date_Edit.CurrentValue, 11)
            End If
            ' The key is also taken from the posted form, next to the query-string value set in
            ' Page_Main.
            If Not UploadFiles.UploadID.FldIsDetailKey Then UploadFiles.UploadID.FormValue = ObjForm.GetValue("x_UploadID")
        End Sub

        '
        ' Restore form values
        '
        Sub RestoreFormValues()
            ' LoadRow runs first so that values not posted, such as the stored upload file name,
            ' are filled from the database. The posted values are then copied over the current
            ' values so the user sees what they typed. This relies on the key already being set.
            LoadRow()
            UploadFiles.CompanyID.CurrentValue = UploadFiles.CompanyID.FormValue
            UploadFiles.Title.CurrentValue = UploadFiles.Title.FormValue
            UploadFiles.UserID_Add.CurrentValue = UploadFiles.UserID_Add.FormValue
            UploadFiles.Date_Add.CurrentValue = UploadFiles.Date_Add.FormValue
            ' FormValue holds the display text, so it is converted back with format code 11, the
            ' same as in LoadFormValues.
            UploadFiles.Date_Add.CurrentValue = ew_UnformatDateTime(UploadFiles.Date_Add.CurrentValue, 11)
            UploadFiles.UserID_Edit.CurrentValue = UploadFiles.UserID_Edit.FormValue
            UploadFiles.Date_Edit.CurrentValue = UploadFiles.Date_Edit.FormValue
            UploadFiles.Date_Edit.CurrentValue = ew_UnformatDateTime(UploadFiles.Date_Edit.CurrentValue, 11)
            UploadFiles.UploadID.CurrentValue = UploadFiles.UploadID.FormValue
        End Sub

        '
        ' Load row based on key values
        '
        Public Function LoadRow() As Boolean
            ' The base filter is the key filter. Row_Selecting may change it before it becomes
            ' CurrentFilter, and the table's SQL is built from that filter. Any exception counts
            ' as "not found" unless debug mode rethrows it. The temporary reader is closed in
            ' Finally on every path.
            Dim sFilter As String = UploadFiles.KeyFilter

            ' Call Row Selecting event
            UploadFiles.Row_Selecting(sFilter)

            ' Load SQL based on filter
            UploadFiles.CurrentFilter = sFilter
            Dim sSql As String = UploadFiles.SQL
            Dim res As Boolean = False
            Dim dr As SqlDataReader = Nothing
            Try
                dr = Conn.GetTempDataReader(sSql)
                ' Only the first row is used; an empty result returns False.
                If Not dr.Read() Then
                    res = False
                Else
                    ' Load row values
                    LoadRowValues(dr)
                    res = True
                End If
            Catch
                If EW_DEBUG_ENABLED Then Throw
                res = False
            Finally
                Conn.CloseTempDataReader()
            End Try
            Return res
        End Function

        '
        ' Load row values from recordset
        '
        Public Sub LoadRowValues(ByRef dr As SqlDataReader)
            ' The row is read into a dictionary and passed to Row_Selected before its values are
            ' copied. The Upload column goes into zUpload.Upload.DbValue, which EditRow later uses
            ' as the original file name.
            If dr Is Nothing Then Return
            ' Call Row Selected event
            Dim row As OrderedDictionary = Conn.GetRow(dr)
            UploadFiles.Row_Selected(row)
            UploadFiles.UploadID.DbValue = row("UploadID")
            UploadFiles.CompanyID.DbValue = row("CompanyID")
            UploadFiles.zUpload.Upload.DbValue = row("Upload")
            UploadFiles.Title.DbValue = row("Title")
            UploadFiles.UserID_Add.DbValue = row("UserID_Add")
            UploadFiles.Date_Add.DbValue = row("Date_Add")
            UploadFiles.UserID_Edit.DbValue = row("UserID_Edit")
            UploadFiles.Date_Edit.DbValue = row("Date_Edit")
        End Sub

        '
        ' Render row values based on field settings
        '
        Sub RenderRow()

            ' Call Row_Rendering event
            UploadFiles.Row_Rendering()

            ' The view branch is never reached from this page, because Page_Main always sets the
            ' edit row type before calling RenderRow.
            If UploadFiles.RowType = EW_ROWTYPE_VIEW Then ' View row

                ' UploadID
                UploadFiles.UploadID.ViewValue = UploadFiles.UploadID.CurrentValue
                UploadFiles.UploadID.ViewCustomAttributes = ""

                ' CompanyID
                If ew_NotEmpty(UploadFiles.CompanyID.CurrentValue) Then
                    ' The lookup WHERE clause joins the lookup filter and the key filter with AND,
                    ' each in parentheses. For a CompanyID of 5, as passed through ew_AdjustSql,
                    ' the query ends in "WHERE ([CompanyID] >= 0) AND ([CompanyID] = 5) ORDER BY
                    ' [Name_Unused] Asc". The first row's column becomes the view value; with no
                    ' row, the raw ID is shown.
                    sFilterWrk = "[CompanyID] = " & ew_AdjustSql(UploadFiles.CompanyID.CurrentValue) & ""
                    sSqlWrk = "SELECT [Name_Unused] FROM [dbo].[Company]"
                    sWhereWrk = ""
                    sLookupTblFilter = "[CompanyID] >= 0"
                    If ew_NotEmpty(sLookupTblFilter) Then
                        If sWhereWrk <> "" Then sWhereWrk = sWhereWrk & " AND "
                        sWhereWrk = sWhereWrk & "(" & sLookupTblFilter & ")"
                    End If
                    If sFilterWrk <> "" Then
                        If sWhereWrk <> "" Then sWhereWrk = sWhereWrk & " AND "
                        sWhereWrk = sWhereWrk & "(" & sFilterWrk & ")"
                    End If
                    If sWhereWrk <> "" Then
                        sSqlWrk = sSqlWrk & " WHERE " & sWhereWrk
                    End If
                    sSqlWrk &= " ORDER BY [Name_Unused] Asc"
                    drWrk = Conn.GetTempDataReader(sSqlWrk)
                    If drWrk.Read Then
                        UploadFiles.CompanyID.ViewValue = drWrk("Name_Unused")
                    Else
                        UploadFiles.CompanyID.ViewValue = UploadFiles.CompanyID.CurrentValue
                    End If
                    Conn.CloseTempDataReader()
                Else
                    ' An empty CompanyID is shown as DBNull rather than being looked up.
                    UploadFiles.CompanyID.ViewValue = DBNull.Value
                End If
                UploadFiles.CompanyID.ViewCustomAttributes = ""

                ' Upload
                If Not IsDBNull(UploadFiles.zUpload.Upload.DbValue) Then
                    ' The stored file name is the view value; an empty string is used when the
                    ' column is null.
                    UploadFiles.zUpload.ViewValue = UploadFiles.zUpload.Upload.DbValue
                Else
                    UploadFiles.zUpload.ViewValue = ""
                End If
                UploadFiles.zUpload.ViewCustomAttributes = ""

                ' Title
                UploadFiles.Title.ViewValue = UploadFiles.Title.CurrentValue
                UploadFiles.Title.ViewCustomAttributes = ""

                ' UserID_Add
                If ew_NotEmpty(UploadFiles.UserID_Add.CurrentValue) Then
                    ' Same lookup pattern as CompanyID, against Users by UserID, with no extra
                    ' lookup filter and no ORDER BY. The raw ID is shown if no user matches.
                    sFilterWrk = "[UserID] = " & ew_AdjustSql(UploadFiles.UserID_Add.CurrentValue) & ""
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
                    If drWrk.Read Then
                        UploadFiles.UserID_Add.ViewValue = drWrk("FullName")
                    Else
                        UploadFiles.UserID_Add.ViewValue = UploadFiles.UserID_Add.CurrentValue
                    End If
                    Conn.CloseTempDataReader()
                Else
                    UploadFiles.UserID_Add.ViewValue = DBNull.Value
                End If
                UploadFiles.UserID_Add.ViewCustomAttributes = ""

                ' Date_Add
                UploadFiles.Date_Add.ViewValue = UploadFiles.Date_Add.CurrentValue
                ' Format code 11 is the same code LoadFormValues uses to parse the date back.
                UploadFiles.Date_Add.ViewValue = ew_FormatDateTime(UploadFiles.Date_Add.ViewValue, 11)
                UploadFiles.Date_Add.ViewCustomAttributes = ""

                ' UserID_Edit
                If ew_NotEmpty(UploadFiles.UserID_Edit.CurrentValue) Then
                    ' Same Users lookup as UserID_Add, for the last editor.
                    sFilterWrk = "[UserID] = " & ew_AdjustSql(UploadFiles.UserID_Edit.CurrentValue) & ""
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
                    If drWrk.Read Then
                        UploadFiles.UserID_Edit.ViewValue = drWrk("FullName")
                    Else
                        UploadFiles.UserID_Edit.ViewValue = UploadFiles.UserID_Edit.CurrentValue
                    End If
                    Conn.CloseTempDataReader()
                Else
                    UploadFiles.UserID_Edit.ViewValue = DBNull.Value
                End If
                UploadFiles.UserID_Edit.ViewCustomAttributes = ""

                ' Date_Edit
                UploadFiles.Date_Edit.ViewValue = UploadFiles.Date_Edit.CurrentValue
                UploadFiles.Date_Edit.ViewValue = ew_FormatDateTime(UploadFiles.Date_Edit.ViewValue, 11)
                UploadFiles.Date_Edit.ViewCustomAttributes = ""

                ' CompanyID
                UploadFiles.CompanyID.LinkCustomAttributes = ""
                UploadFiles.CompanyID.HrefValue = ""
                UploadFiles.CompanyID.TooltipValue = ""

                ' Upload
                UploadFiles.zUpload.LinkCustomAttributes = ""
                If Not IsDBNull(UploadFiles.zUpload.Upload.DbValue) Then
                    ' The link is the web upload path followed by the view value, or by the
                    ' current value when the view value is empty. It opens in a new window, and
                    ' during export ew_ConvertFullUrl turns it into a full URL.
                    UploadFiles.zUpload.HrefValue = ew_UploadPathEx(False, UploadFiles.zUpload.UploadPath) & IIf(ew_NotEmpty(UploadFiles.zUpload.ViewValue), Convert.ToString(UploadFiles.zUpload.ViewValue), Convert.ToString(UploadFiles.zUpload.CurrentValue))
                    UploadFiles.zUpload.LinkAttrs("target") = "_blank"
                    If UploadFiles.Export <> "" Then UploadFiles.zUpload.HrefValue = ew_ConvertFullUrl(Convert.ToString(UploadFiles.zUpload.HrefValue))
                Else
                    UploadFiles.zUpload.HrefValue = ""
                End If
                UploadFiles.zUpload.TooltipValue = ""

                ' Title
                UploadFiles.Title.LinkCustomAttributes = ""
                UploadFiles.Title.HrefValue = ""
                UploadFiles.Title.TooltipValue = ""

                ' UserID_Add
                UploadFiles.UserID_Add.LinkCustomAttributes = ""
                UploadFiles.UserID_Add.HrefValue = ""
                UploadFiles.UserID_Add.TooltipValue = ""

                ' Date_Add
                UploadFiles.Date_Add.LinkCustomAttributes = ""
                UploadFiles.Date_Add.HrefValue = ""
                UploadFiles.Date_Add.TooltipValue = ""

                ' UserID_Edit
                UploadFiles.UserID_Edit.LinkCustomAttributes = ""
                UploadFiles.UserID_Edit.HrefValue = ""
                UploadFiles.UserID_Edit.TooltipValue = ""

                ' Date_Edit
                UploadFiles.Date_Edit.LinkCustomAttributes = ""
                UploadFiles.Date_Edit.HrefValue = ""
                UploadFiles.Date_Edit.TooltipValue = ""
            ElseIf UploadFiles.RowType = EW_ROWTYPE_EDIT Then ' Edit row

                ' CompanyID
                UploadFiles.CompanyID.EditCustomAttributes = "class='Company'"
                ' With no key filter, every company that passes the lookup filter is listed. The
                ' extra display columns are blank aliases, probably to fill the layout the
                ' dropdown rendering expects.
                sFilterWrk = ""
                sSqlWrk = "SELECT [CompanyID], [Name_Unused] AS [DispFld], '' AS [Disp2Fld], '' AS [Disp3Fld], '' AS [Disp4Fld], '' AS [SelectFilterFld] FROM [dbo].[Company]"
                sWhereWrk = ""
                sLookupTblFilter = "[CompanyID] >= 0"
                If ew_NotEmpty(sLookupTblFilter) Then
                    If sWhereWrk <> "" Then sWhereWrk = sWhereWrk & " AND "
                    sWhereWrk = sWhereWrk & "(" & sLookupTblFilter & ")"
                End If
                If sFilterWrk <> "" Then
                    If sWhereWrk <> "" Then sWhereWrk = sWhereWrk & " AND "
                    sWhereWrk = sWhereWrk & "(" & sFilterWrk & ")"
                End If
                If sWhereWrk <> "" Then
                    sSqlWrk = sSqlWrk & " WHERE " & sWhereWrk
                End If
                sSqlWrk &= " ORDER BY [Name_Unused] Asc"
                alwrk = Conn.GetRows(sSqlWrk)
                ' A first entry is added with key "" and the "please select" phrase. Leaving it
                ' selected posts an empty CompanyID, which ValidateForm rejects as a required
                ' field.
                alwrk.Insert(0, New OrderedDictionary)
                CType(alwrk(0), OrderedDictionary).Add("0", "")
                CType(alwrk(0), OrderedDictionary).Add("1", Language.Phrase("PleaseSelect"))
                UploadFiles.CompanyID.EditValue = alwrk

                ' Upload
                UploadFiles.zUpload.EditCustomAttributes = ""
                If Not IsDBNull(UploadFiles.zUpload.Upload.DbValue) Then
                    ' In edit mode the upload shows the stored file name, or an empty string when
                    ' there is none.
                    UploadFiles.zUpload.EditValue = UploadFiles.zUpload.Upload.DbValue
                Else
                    UploadFiles.zUpload.EditValue = ""
                End If

                ' Title
                UploadFiles.Title.EditCustomAttributes = ""
                ' The title is HTML-encoded because it is placed inside an input value.
                UploadFiles.Title.EditValue = ew_HtmlEncode(UploadFiles.Title.CurrentValue)

                ' Edit refer script
                ' CompanyID

                UploadFiles.CompanyID.HrefValue = ""

                ' Upload
                If Not IsDBNull(UploadFiles.zUpload.Upload.DbValue) Then
                    ' Same link building as in the view branch, but it prefers EditValue over the
                    ' current value.
                    UploadFiles.zUpload.HrefValue = ew_UploadPathEx(False, UploadFiles.zUpload.UploadPath) & IIf(ew_NotEmpty(UploadFiles.zUpload.EditValue), Convert.ToString(UploadFiles.zUpload.EditValue), Convert.ToString(UploadFiles.zUpload.CurrentValue))
                    UploadFiles.zUpload.LinkAttrs("target") = "_blank"
                    If UploadFiles.Export <> "" Then UploadFiles.zUpload.HrefValue = ew_ConvertFullUrl(Convert.ToString(UploadFiles.zUpload.HrefValue))
                Else
                    UploadFiles.zUpload.HrefValue = ""
                End If

                ' Title
                UploadFiles.Title.HrefValue = ""

                ' UserID_Add
                UploadFiles.UserID_Add.HrefValue = ""

                ' Date_Add
                UploadFiles.Date_Add.HrefValue = ""

                ' UserID_Edit
                UploadFiles.UserID_Edit.HrefValue = ""

                ' Date_Edit
                UploadFiles.Date_Edit.HrefValue = ""
            End If
            ' Field titles are set up only for input rows: add, edit and search.
            If UploadFiles.RowType = EW_ROWTYPE_ADD OrElse UploadFiles.RowType = EW_ROWTYPE_EDIT OrElse UploadFiles.RowType = EW_ROWTYPE_SEARCH Then ' Add / Edit / Search row
                UploadFiles.SetupFieldTitles()
            End If

            ' Call Row Rendered event
            If UploadFiles.RowType <> EW_ROWTYPE_AGGREGATEINIT Then
                ' Row_Rendered runs for every row type except aggregate init.
                UploadFiles.Row_Rendered()
            End If
        End Sub

        '
        ' Validate form
        '
        Function ValidateForm() As Boolean

            ' Initialize form error message
            gsFormError = ""

            ' Check file type
            If Not ew_CheckFileType(UploadFiles.zUpload.Upload.FileName) Then ew_AddMessage(gsFormError, Language.Phrase("WrongFileType"))

            ' Check file size
            If UploadFiles.zUpload.Upload.FileSize > 0 Then
                ' The size check is skipped when no file was sent (size 0). Above 2000000 an error
                ' is added, with "%s" in the phrase replaced by that limit.
                If UploadFiles.zUpload.Upload.FileSize > 2000000 Then ew_AddMessage(gsFormError, Language.Phrase("MaxFileSize").Replace("%s", Convert.ToString(2000000)))
            End If
            ' CompanyID is required. An empty value, including the "please select" entry, adds an
            ' error naming the field's caption.
            If ew_Empty(UploadFiles.CompanyID.FormValue) Then
                ew_AddMessage(gsFormError, Language.Phrase("EnterRequiredField") & " - " & UploadFiles.CompanyID.FldCaption)
            End If

            ' Return validate result
            ValidateForm = ew_Empty(gsFormError)

            ' Call Form_CustomValidate event
            Dim sFormCustomError As String = ""
            ' Because AndAlso short-circuits, Form_CustomValidate runs only when the built-in
            ' checks passed. Any custom error text is then appended to gsFormError, which
            ' Page_Main shows as the failure message.
            ValidateForm = ValidateForm AndAlso Form_CustomValidate(sFormCustomError)
            ew_AddMessage(gsFormError, sFormCustomError)
        End Function

        '
        ' Update record based on key values
        '
        Public Function EditRow() As Boolean
            ' Reads the current row with a non-temporary reader, so dr is closed by hand on each
            ' path. The old values go into rsold, and only the columns to write are collected into
            ' rs. Row_Updating may veto the change. New upload files are saved before the UPDATE,
            ' and the replaced file is deleted only after it succeeds.
            Dim EditRowOk As Boolean = False
            Dim dr As SqlDataReader = Nothing
            Dim rsold As OrderedDictionary = Nothing
            Dim rs As New OrderedDictionary
            Dim sFilter As String = UploadFiles.KeyFilter
            UploadFiles.CurrentFilter = sFilter
            Dim sSql As String = UploadFiles.SQL
            Try
                dr = Conn.GetDataReader(sSql)
            Catch ex As Exception
                If EW_DEBUG_ENABLED Then Throw
                ' A failure to open the reader becomes the failure message, and the method returns
                ' False.
                FailureMessage = ex.Message
                If dr IsNot Nothing Then dr.Close()
                Return False
            End Try
            ' If no row matches the key, the method returns False without a message.
            If Not dr.Read() Then
                dr.Close()
                Return False
            End If

            ' Save old values
            Try
                ' rsold keeps the values from before the edit, for Row_Updating, Row_Updated and
                ' the original upload name.
                rsold = Conn.GetRow(dr)

                ' Field CompanyID
                UploadFiles.CompanyID.SetDbValue(rs, UploadFiles.CompanyID.CurrentValue, DBNull.Value, UploadFiles.CompanyID.ReadOnly)

                ' Upload
                If UploadFiles.zUpload.Upload.Action = "1" Then ' Keep
                ElseIf UploadFiles.zUpload.Upload.Action = "2" OrElse UploadFiles.zUpload.Upload.Action = "3" Then ' Replace / Remove
                    ' Action "1" (keep) puts no Upload entry in rs, so that column is left alone.
                    ' For replace or remove, the original name is restored from rsold, because
                    ' GetUploadFiles may have changed DbValue from the session.
                    UploadFiles.zUpload.Upload.DbValue = rsold("Upload") ' Get original value
                    ' A null upload value means the file was removed, so the column is set to
                    ' DBNull.
                    If IsDBNull(UploadFiles.zUpload.Upload.Value) Then
                        rs("Upload") = DBNull.Value
                    Else
                        ' If the new file name matches the stored one (compared as text by
                        ' ew_SameText), the same name is kept and the file is overwritten.
                        ' Otherwise ew_UploadFileNameEx picks a name in the physical upload folder
                        ' for the new file.
                        If ew_SameText(UploadFiles.zUpload.Upload.FileName, UploadFiles.zUpload.Upload.DbValue) Then ' Replace
                            rs("Upload") = UploadFiles.zUpload.Upload.FileName
                        Else
                            rs("Upload") = ew_UploadFileNameEx(ew_UploadPathEx(True, UploadFiles.zUpload.UploadPath), UploadFiles.zUpload.Upload.FileName) ' Get new file name
                        End If
                    End If
                End If

                ' Field Title
                UploadFiles.Title.SetDbValue(rs, UploadFiles.Title.CurrentValue, DBNull.Value, UploadFiles.Title.ReadOnly)

                ' Field UserID_Edit
                UploadFiles.UserID_Edit.DbValue = CurrentUserID()
                ' UserID_Edit and Date_Edit are stamped on every update, whatever the user posted.
                rs("UserID_Edit") = UploadFiles.UserID_Edit.DbValue

                ' Field Date_Edit
                UploadFiles.Date_Edit.DbValue = ew_CurrentDateTime()
                rs("Date_Edit") = UploadFiles.Date_Edit.DbValue
            Catch ex As Exception
                If EW_DEBUG_ENABLED Then Throw
                FailureMessage = ex.Message
                dr.Close()
                Return False
            End Try
            dr.Close()

            ' Call Row Updating event
            Dim bUpdateRow As Boolean = UploadFiles.Row_Updating(rsold, rs)
            ' Row_Updating receives the old and new values and may cancel the update.
            If bUpdateRow Then
                ' Files are written before the database update runs; the old one is deleted only
                ' after the update succeeds, so the record never names a deleted file.
                If Not IsDBNull(UploadFiles.zUpload.Upload.Value) Then
                    If ew_SameText(UploadFiles.zUpload.Upload.FileName, UploadFiles.zUpload.Upload.DbValue) Then ' Replace
                        ' On replace the file is saved under the same name with the final flag
                        ' True.
                        UploadFiles.zUpload.Upload.SaveToFile(UploadFiles.zUpload.UploadPath, rs("Upload"), True)
                        UploadFiles.zUpload.Upload.DbValue = "" ' No need to delete any more
                    Else
                        ' A file with a different name is saved under the name chosen for
                        ' rs("Upload"), with the flag False.
                        UploadFiles.zUpload.Upload.SaveToFile(UploadFiles.zUpload.UploadPath, rs("Upload"), False)
                    End If
                End If

                ' Update current values
                Try
                    If rs.Count > 0 Then
                        ' Update returns the number of rows affected. For example, 1 gives True
                        ' and 0 gives False.
                        EditRowOk = UploadFiles.Update(rs) > 0
                    Else
                        EditRowOk = True
                    End If
                Catch ex As Exception
                    If EW_DEBUG_ENABLED Then Throw
                    FailureMessage = ex.Message
                    Return False
                End Try
                If EditRowOk AndAlso (UploadFiles.zUpload.Upload.Action = "2" OrElse UploadFiles.zUpload.Upload.Action = "3") Then ' Replace / Remove
                    ' The old file is removed only after a successful replace or remove, and only
                    ' when a name is still recorded. A same-name replace has already cleared it
                    ' above, so that file stays.
                    If ew_NotEmpty(UploadFiles.zUpload.Upload.DbValue) Then ew_DeleteFile(ew_UploadPathEx(True, UploadFiles.zUpload.UploadPath) & UploadFiles.zUpload.Upload.DbValue)
                End If
            Else
                ' A cancel message set by Row_Updating is used once and then cleared; otherwise
                ' the generic "update cancelled" phrase is shown.
                If UploadFiles.CancelMessage <> "" Then
                    FailureMessage = UploadFiles.CancelMessage
                    UploadFiles.CancelMessage = ""
                Else
                    FailureMessage = Language.Phrase("UpdateCancelled")
                End If
                EditRowOk = False
            End If
            If EditRowOk Then
                ' Row_Updated runs only after a successful update, with the old and new values.
                UploadFiles.Row_Updated(rsold, rs)
            End If

            ' Clean upload path if any
            UploadFiles.zUpload.Upload.RemoveFromSession()
            ' Upload state saved to the session by GetUploadFiles is removed on every path that
            ' reaches here. The early Return False paths above leave it in place.
            Return EditRowOk
        End Function

#Region "Page Function"

        '
        ' Page Load
        '
        Sub Page_Load()
        End Sub

        '
        ' Page Unload
        '
        Sub Page_Unload()
        End Sub

        '
        ' Page Redirecting
        '
        Sub Page_Redirecting(ByRef url As String)
        End Sub

        '
        ' Message Showing event
        '
        ' type = ""|"success"|"failure"
        Sub Message_Showing(ByRef msg As String, ByVal type As String)
        End Sub

        '
        ' Page Data Rendering event
        '
        Sub Page_DataRendering(ByRef header As String)
        End Sub

        '
        ' Page Data Rendered event
        '
        Sub Page_DataRendered(ByRef footer As String)
        End Sub

        '
        ' Form Custom Validate event
        '
        Function Form_CustomValidate(ByRef CustomError As String) As Boolean

            ' Return error message in CustomError
            Return True
        End Function

#End Region
    End Class
End Class
