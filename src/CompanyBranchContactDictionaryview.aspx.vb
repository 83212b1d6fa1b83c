Partial Public Class CompanyBranchContactDictionaryview
    Inherits AspNetMaker9_Travel_System_Centralized

    Public CompanyBranchContactDictionary_view As cCompanyBranchContactDictionary_view

    '
    '  Page Load event
    '
    Protected Sub Page_Load(ByVal sender As Object, ByVal e As EventArgs)
        ' CurrentPage is set before Page_Init, which may redirect and end the request.
        CompanyBranchContactDictionary_view = New cCompanyBranchContactDictionary_view(Me)
        CurrentPage = CompanyBranchContactDictionary_view

        ' Page init
        CompanyBranchContactDictionary_view.Page_Init()

        ' Buffer output
        Response.Buffer = True

        ew_Header(False)

        ' Page main processing
        CompanyBranchContactDictionary_view.Page_Main()
    End Sub

    '
    '  Page Unload event
    '
    Protected Sub Page_Unload(ByVal sender As Object, ByVal e As EventArgs)
        ' Dispose runs Page_Terminate with no URL: it closes the connection and the table objects
        ' without a redirect.
        If (CompanyBranchContactDictionary_view IsNot Nothing) Then
            CompanyBranchContactDictionary_view.Dispose()
        End If
    End Sub

    '
    ' Page class
    '
    Public Class cCompanyBranchContactDictionary_view
        Inherits AspNetMakerPage
        Implements IDisposable

        '
        ' Constructor
        '
        Public Sub New(ByRef APage As AspNetMaker9_Travel_System_Centralized)
            m_ParentPage = APage ' Parent page
            m_Page = Me
            m_PageID = "view" ' Page ID
            m_PageObjName = "CompanyBranchContactDictionary_view" ' Page object name
            m_PageObjTypeName = "cCompanyBranchContactDictionary_view" ' Page object type name

            ' Language object
            If Language Is Nothing Then
                Language = New cLanguage(Me)
            End If

            ' Table object (CompanyBranchContactDictionary)
            If CompanyBranchContactDictionary Is Nothing Then
                CompanyBranchContactDictionary = New cCompanyBranchContactDictionary(Me)
            End If

            ' Table object (Users)
            If Users Is Nothing Then
                Users = New cUsers(Me)
            End If
            m_TableName = "CompanyBranchContactDictionary"

            ' Initialize table object
            m_Table = CompanyBranchContactDictionary
            CurrentTable = CompanyBranchContactDictionary

            ' Start up export: the printer-friendly link carries the record's key, so that it
            ' shows the same record.
            If ew_Get("BranchID") <> "" Then KeyUrl = KeyUrl & "&BranchID=" & ew_UrlEncode(ew_Get("BranchID"))
            If ew_Get("LanguageID") <> "" Then KeyUrl = KeyUrl & "&LanguageID=" & ew_UrlEncode(ew_Get("LanguageID"))
            ExportPrintUrl = PageUrl & "export=print" & KeyUrl

            ' Connect to database
            If Conn Is Nothing Then
                Conn = New cConnection
            End If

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
            ' Login is checked again once the user level has loaded; without the view right the
            ' user goes back to the list page.
            If (Not Security.IsLoggedIn()) Then
                Security.SaveLastUrl()
                Call Page_Terminate("login.aspx")
            End If
            If (Not Security.CanView) Then
                Security.SaveLastUrl()
                Call Page_Terminate("CompanyBranchContactDictionarylist.aspx")
            End If

            ' Load user ID
            Security.UserID_Loading()
            If (Security.IsLoggedIn()) Then Security.LoadUserID()
            Security.UserID_Loaded()

            ' Get export parameters
            If (ew_Get("export") <> "") Then
                CompanyBranchContactDictionary.Export = ew_Get("export")
            End If
            gsExport = CompanyBranchContactDictionary.Export ' Get export parameter, used in header
            gsExportFile = CompanyBranchContactDictionary.TableVar ' Get export file, used in header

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
            CompanyBranchContactDictionary.Dispose()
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
            ListUrl = CompanyBranchContactDictionary.ListUrl

            ' Get the key (BranchID and LanguageID) from the query string
            If (ew_Get("BranchID") <> "") Then
                CompanyBranchContactDictionary.BranchID.QueryStringValue = ew_Get("BranchID")
            End If
            If (ew_Get("LanguageID") <> "") Then
                CompanyBranchContactDictionary.LanguageID.QueryStringValue = ew_Get("LanguageID")
            End If
            ' Without a whole key there is nothing to show; a redirect ends the request.
            If ew_Empty(CompanyBranchContactDictionary.BranchID.CurrentValue) OrElse ew_Empty(CompanyBranchContactDictionary.LanguageID.CurrentValue) Then
                Page_Terminate(ListUrl) ' Nothing to view, return
            End If
            If Not LoadRow() Then ' Load record based on key
                FailureMessage = Language.Phrase("NoRecord") ' No record found
                Page_Terminate(ListUrl) ' No matching record, return to list
            End If

            ' Render the record
            CompanyBranchContactDictionary.RowType = EW_ROWTYPE_VIEW ' View row
            CompanyBranchContactDictionary.ResetAttrs()
            RenderRow()
        End Sub

        '
        ' Load row based on key values
        '
        Public Function LoadRow() As Boolean
            Dim dr As SqlDataReader = Nothing
            Dim sFilter As String = CompanyBranchContactDictionary.KeyFilter

            ' Call Row Selecting event
            CompanyBranchContactDictionary.Row_Selecting(sFilter)

            ' Load sql based on filter
            CompanyBranchContactDictionary.CurrentFilter = sFilter
            Dim sSql As String = CompanyBranchContactDictionary.SQL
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
            CompanyBranchContactDictionary.Row_Selected(row)
            CompanyBranchContactDictionary.BranchID.DbValue = row("BranchID")
            CompanyBranchContactDictionary.LanguageID.DbValue = row("LanguageID")
            CompanyBranchContactDictionary.Title.DbValue = row("Title")
            CompanyBranchContactDictionary.Details.DbValue = row("Details")
            CompanyBranchContactDictionary.Sort.DbValue = row("Sort")
            ' Show is held as the string "1" or "0", which RenderRow and the view compare against.
            CompanyBranchContactDictionary.Show.DbValue = IIf(ew_ConvertToBool(row("Show")), "1", "0")
            CompanyBranchContactDictionary.UserID_Add.DbValue = row("UserID_Add")
            CompanyBranchContactDictionary.Date_Add.DbValue = row("Date_Add")
            CompanyBranchContactDictionary.UserID_Edit.DbValue = row("UserID_Edit")
            CompanyBranchContactDictionary.Date_Edit.DbValue = row("Date_Edit")
        End Sub

        '
        ' Render row values based on field settings
        '
        Public Sub RenderRow()
            ' Initialize URLs
            AddUrl = CompanyBranchContactDictionary.AddUrl
            EditUrl = CompanyBranchContactDictionary.EditUrl
            DeleteUrl = CompanyBranchContactDictionary.DeleteUrl

            ' Call Row_Rendering event
            CompanyBranchContactDictionary.Row_Rendering()

            ' View row
            If (CompanyBranchContactDictionary.RowType = EW_ROWTYPE_VIEW) Then ' View row

                ' BranchID
                CompanyBranchContactDictionary.BranchID.ViewValue = CompanyBranchContactDictionary.BranchID.CurrentValue
                CompanyBranchContactDictionary.BranchID.ViewCustomAttributes = ""

                ' LanguageID
                CompanyBranchContactDictionary.LanguageID.ViewValue = CompanyBranchContactDictionary.LanguageID.CurrentValue
                CompanyBranchContactDictionary.LanguageID.ViewCustomAttributes = ""

                ' Title
                CompanyBranchContactDictionary.Title.ViewValue = CompanyBranchContactDictionary.Title.CurrentValue
                CompanyBranchContactDictionary.Title.ViewCustomAttributes = ""

                ' Details
                CompanyBranchContactDictionary.Details.ViewValue = CompanyBranchContactDictionary.Details.CurrentValue
                CompanyBranchContactDictionary.Details.ViewCustomAttributes = ""

                ' Sort
                CompanyBranchContactDictionary.Sort.ViewValue = CompanyBranchContactDictionary.Sort.CurrentValue
                CompanyBranchContactDictionary.Sort.ViewCustomAttributes = ""

                ' Show
                If (Convert.ToString(CompanyBranchContactDictionary.Show.CurrentValue) = "1") Then
                    CompanyBranchContactDictionary.Show.ViewValue = IIf(CompanyBranchContactDictionary.Show.FldTagCaption(1) <> "", CompanyBranchContactDictionary.Show.FldTagCaption(1), "Y")
                Else
                    CompanyBranchContactDictionary.Show.ViewValue = IIf(CompanyBranchContactDictionary.Show.FldTagCaption(2) <> "", CompanyBranchContactDictionary.Show.FldTagCaption(2), "N")
                End If
                CompanyBranchContactDictionary.Show.ViewCustomAttributes = ""

                ' UserID_Add
                CompanyBranchContactDictionary.UserID_Add.ViewValue = UserFullName(CompanyBranchContactDictionary.UserID_Add.CurrentValue)
                CompanyBranchContactDictionary.UserID_Add.ViewCustomAttributes = ""

                ' Date_Add
                CompanyBranchContactDictionary.Date_Add.ViewValue = CompanyBranchContactDictionary.Date_Add.CurrentValue
                CompanyBranchContactDictionary.Date_Add.ViewValue = ew_FormatDateTime(CompanyBranchContactDictionary.Date_Add.ViewValue, 11)
                CompanyBranchContactDictionary.Date_Add.ViewCustomAttributes = ""

                ' UserID_Edit
                CompanyBranchContactDictionary.UserID_Edit.ViewValue = UserFullName(CompanyBranchContactDictionary.UserID_Edit.CurrentValue)
                CompanyBranchContactDictionary.UserID_Edit.ViewCustomAttributes = ""

                ' Date_Edit
                CompanyBranchContactDictionary.Date_Edit.ViewValue = CompanyBranchContactDictionary.Date_Edit.CurrentValue
                CompanyBranchContactDictionary.Date_Edit.ViewValue = ew_FormatDateTime(CompanyBranchContactDictionary.Date_Edit.ViewValue, 11)
                CompanyBranchContactDictionary.Date_Edit.ViewCustomAttributes = ""
            End If

            ' Call Row Rendered event (not for aggregate init rows)
            If (CompanyBranchContactDictionary.RowType <> EW_ROWTYPE_AGGREGATEINIT) Then
                CompanyBranchContactDictionary.Row_Rendered()
            End If
        End Sub

        '
        ' User's full name from [dbo].[Users]; the raw ID when no user matches, DBNull when empty
        '
        Private Function UserFullName(ByVal id As Object) As Object
            If ew_Empty(id) Then Return System.DBNull.Value
            sFilterWrk = "[UserID] = " & ew_AdjustSql(id) & ""
            sSqlWrk = "SELECT [FullName] FROM [dbo].[Users]"
            sWhereWrk = ""
            If (sFilterWrk <> "") Then
                If (sWhereWrk <> "") Then sWhereWrk = sWhereWrk & " AND "
                sWhereWrk = sWhereWrk & "(" & sFilterWrk & ")"
            End If
            If (sWhereWrk <> "") Then
                sSqlWrk = sSqlWrk & " WHERE " & sWhereWrk
            End If
            drWrk = Conn.GetTempDataReader(sSqlWrk)
            Dim v As Object = id
            If (drWrk.Read()) Then v = drWrk("FullName")
            Conn.CloseTempDataReader()
            Return v
        End Function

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
            If (ew_NotEmpty(CompanyBranchContactDictionary.Export)) Then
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

#Region "Page Class Members"
        Private drWrk As DbDataReader
        Private sSqlWrk As String
        Private sWhereWrk As String
        Private sFilterWrk As String
        Public AddUrl As String = ""
        Public EditUrl As String = ""
        Public DeleteUrl As String = ""
        Public ListUrl As String = ""
        Public KeyUrl As String = ""
        Public ExportPrintUrl As String = ""
        Public PageHeader As String = ""
        Public PageFooter As String = ""
        Public ExportOptions As cListOptions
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
                If CompanyBranchContactDictionary.UseTokenInUrl Then sUrl = sUrl & "t=" & CompanyBranchContactDictionary.TableVar & "&"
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
#End Region

#Region "Class Variables"
        Public ReadOnly Property AspNetPage() As CompanyBranchContactDictionaryview
            Get
                Return CType(m_ParentPage, CompanyBranchContactDictionaryview)
            End Get
        End Property

        ''' <summary>
        ''' Table objects live on the parent page and are shared with it.
        ''' </summary>
        Public Property CompanyBranchContactDictionary As cCompanyBranchContactDictionary
            Get
                Return ParentPage.CompanyBranchContactDictionary
            End Get
            Set
                ParentPage.CompanyBranchContactDictionary = Value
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
