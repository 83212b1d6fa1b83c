Partial Public Class AspNetMaker9_Travel_System_Centralized

    ' ADO type numbers used below: 3 int, 6 money, 11 bit, 135 datetime, 202 nvarchar, 203 nvarchar(max)

    '
    ' Table: Agents
    '
    Public Class cAgents
        Inherits cTable
        ''' <summary>
        ''' Each field here is assigned once in the constructor through AddField, which also appends
        ''' it to Fields, so Fields follows the order of the AddField calls, not the order of this
        ''' declaration.
        ''' </summary>
        Public AgentID, AgentName_Unused, CountryID, Phone, Fax, zEmail, WebSite, HotLine, SenderEmail, SenderName, BCC, GoogleMap, Show, UserID_Add, Date_Add, UserID_Edit, Date_Edit As cField

        Public Sub New(ByVal APage As AspNetMakerPage)
            MyBase.New(APage, "Agents")
            ' AgentID is the only key field, so an agent whose AgentID CurrentValue is 5 gets
            ' KeyFilter "[AgentID] = 5" and KeyUrl "AgentID=5".
            AgentID = AddField("AgentID", 3, isKey:=True)
            ' FldCaption reads its phrase through the field's Table, which AddField sets before
            ' returning, so this message can only be built after AgentID has been assigned.
            AgentID.FldErrMsg = Language.Phrase("IncorrectInteger") & " - " & AgentID.FldCaption
            AgentName_Unused = AddField("AgentName_Unused", 202)
            CountryID = AddField("CountryID", 3)
            Phone = AddField("Phone", 202)
            Fax = AddField("Fax", 202)
            ' With column set to Email, FldVar is "x_zEmail" and phrases are looked up under
            ' "zEmail", while FldName, sort URLs, update dictionaries and SQL use "Email" and
            ' "[Email]".
            zEmail = AddField("zEmail", 202, column:="Email")
            WebSite = AddField("WebSite", 202)
            HotLine = AddField("HotLine", 202)
            SenderEmail = AddField("SenderEmail", 202)
            SenderName = AddField("SenderName", 202)
            BCC = AddField("BCC", 202)
            ' Type 203 maps to EW_DATATYPE_MEMO, while the 202 fields fall through to
            ' EW_DATATYPE_STRING.
            GoogleMap = AddField("GoogleMap", 203)
            ' Type 11 maps to EW_DATATYPE_BOOLEAN.
            Show = AddField("Show", 11)
            UserID_Add = AddField("UserID_Add", 3)
            ' Type 135 maps to EW_DATATYPE_DATE; the third argument, 11, is only stored as
            ' FldDateTimeFormat.
            Date_Add = AddField("Date_Add", 135, 11)
            UserID_Edit = AddField("UserID_Edit", 3)
            Date_Edit = AddField("Date_Edit", 135, 11)
        End Sub
    End Class

    '
    ' Table: Users
    '
    Public Class cUsers
        Inherits cTable
        Public UserID, UserName, Password, FullName, UserLevel As cField

        Public Sub New(ByVal APage As AspNetMakerPage)
            MyBase.New(APage, "Users")
            ' ValidateUser and AutoLogin query dbo.Users with their own SQL, so the login code
            ' does not go through these fields.
            UserID = AddField("UserID", 3, isKey:=True)
            UserName = AddField("UserName", 202)
            Password = AddField("Password", 202)
            FullName = AddField("FullName", 202)
            UserLevel = AddField("UserLevel", 3)
        End Sub
    End Class

    '
    ' Table: ApplicationServices
    '
    Public Class cApplicationServices
        Inherits cTable
        Public ApplicationServiceID, ApplicationID, ServiceName, ServiceDescription As cField

        Public Sub New(ByVal APage As AspNetMakerPage)
            MyBase.New(APage, "ApplicationServices")
            ' SqlOrderBy only shapes the SQL property; ListSQL sorts by the session order that
            ' UpdateSort writes, so the list page does not fall back to this order.
            SqlOrderBy = "[ApplicationID] ASC,[ServiceName] ASC"
            ApplicationServiceID = AddField("ApplicationServiceID", 3, isKey:=True)
            ApplicationID = AddField("ApplicationID", 3)
            ServiceName = AddField("ServiceName", 202)
            ServiceDescription = AddField("ServiceDescription", 203)
        End Sub
    End Class

    '
    ' Table: ClientCompany
    '
    Public Class cClientCompany
        Inherits cTable
        Public ClientID, CompanyID, Date_Add As cField

        Public Sub New(ByVal APage As AspNetMakerPage)
            MyBase.New(APage, "ClientCompany")
            ' Two key fields make a composite key: with ClientID 3 and CompanyID 7, KeyFilter is
            ' "[ClientID] = 3 AND [CompanyID] = 7" and KeyUrl is "ClientID=3&CompanyID=7", always
            ' in this order.
            ClientID = AddField("ClientID", 3, isKey:=True)
            CompanyID = AddField("CompanyID", 3, isKey:=True)
            Date_Add = AddField("Date_Add", 135, 11)
        End Sub
    End Class

    '
    ' Table: CompanyApplicationServices
    '
    Public Class cCompanyApplicationServices
        Inherits cTable
        Public ComAppServ_ID, CompanyID, ApplicationID, ApplicationServiceID, FromDate, ToDate, IsActive, Price, CurrencyID, IsPaid, PayDate, zEmail, Notes, UserID_Add, Date_Add, UserID_Edit, Date_Edit As cField

        Public Sub New(ByVal APage As AspNetMakerPage)
            MyBase.New(APage, "CompanyApplicationServices")
            ComAppServ_ID = AddField("ComAppServ_ID", 3, isKey:=True)
            CompanyID = AddField("CompanyID", 3)
            ApplicationID = AddField("ApplicationID", 3)
            ApplicationServiceID = AddField("ApplicationServiceID", 3)
            ' The date format here is 7, unlike the 11 of the audit dates, and the error message
            ' uses the IncorrectDateDMY phrase.
            FromDate = AddField("FromDate", 135, 7)
            FromDate.FldErrMsg = Language.Phrase("IncorrectDateDMY") & " - " & FromDate.FldCaption
            ToDate = AddField("ToDate", 135, 7)
            ToDate.FldErrMsg = Language.Phrase("IncorrectDateDMY") & " - " & ToDate.FldCaption
            IsActive = AddField("IsActive", 11)
            ' Type 6 maps to EW_DATATYPE_NUMBER, the same category as the type 3 fields.
            Price = AddField("Price", 6)
            CurrencyID = AddField("CurrencyID", 3)
            IsPaid = AddField("IsPaid", 11)
            PayDate = AddField("PayDate", 135, 7)
            zEmail = AddField("zEmail", 202, column:="Email")
            Notes = AddField("Notes", 203)
            UserID_Add = AddField("UserID_Add", 3)
            Date_Add = AddField("Date_Add", 135, 11)
            UserID_Edit = AddField("UserID_Edit", 3)
            Date_Edit = AddField("Date_Edit", 135, 11)
        End Sub
    End Class

    '
    ' Table: CompanyApplicationServices_Archive (detail of CompanyApplicationServices)
    '
    Public Class cCompanyApplicationServices_Archive
        Inherits cTable

        Public Sub New(ByVal APage As AspNetMakerPage)
            ' No AddField call follows, so Fields and KeyFields stay empty, KeyFilter and KeyUrl
            ' are empty strings, and record URLs such as ViewUrl end in a bare "?".
            MyBase.New(APage, "CompanyApplicationServices_Archive")
        End Sub
    End Class

    '
    ' Table: CompanyBranchContactDictionary
    '
    Public Class cCompanyBranchContactDictionary
        Inherits cTable
        Public BranchID, LanguageID, Title, Details, Sort, Show, UserID_Add, Date_Add, UserID_Edit, Date_Edit As cField

        Public Sub New(ByVal APage As AspNetMakerPage)
            MyBase.New(APage, "CompanyBranchContactDictionary")
            ' BranchID and LanguageID together form the key; both are numbers, so a non-numeric
            ' value in either one makes KeyFilter "0=1".
            BranchID = AddField("BranchID", 3, isKey:=True)
            LanguageID = AddField("LanguageID", 3, isKey:=True)
            Title = AddField("Title", 202)
            Details = AddField("Details", 203)
            Sort = AddField("Sort", 3)
            Show = AddField("Show", 11)
            UserID_Add = AddField("UserID_Add", 3)
            Date_Add = AddField("Date_Add", 135, 11)
            UserID_Edit = AddField("UserID_Edit", 3)
            Date_Edit = AddField("Date_Edit", 135, 11)
        End Sub
    End Class

    '
    ' Table: UploadFiles
    '
    Public Class cUploadFiles
        Inherits cTable
        Public UploadID, CompanyID, zUpload, Title, UserID_Add, Date_Add, UserID_Edit, Date_Edit As cField

        Public Sub New(ByVal APage As AspNetMakerPage)
            MyBase.New(APage, "UploadFiles")
            UploadID = AddField("UploadID", 3, isKey:=True)
            CompanyID = AddField("CompanyID", 3)
            ' isUpload gives the field a cUpload, whose posted input is "x_zUpload" ("x2_zUpload"
            ' in grid row 2) and whose action input is "a_zUpload"; the stored column is Upload.
            zUpload = AddField("zUpload", 202, column:="Upload", isUpload:=True)
            Title = AddField("Title", 202)
            UserID_Add = AddField("UserID_Add", 3)
            Date_Add = AddField("Date_Add", 135, 11)
            UserID_Edit = AddField("UserID_Edit", 3)
            Date_Edit = AddField("Date_Edit", 135, 11)
        End Sub
    End Class

    '
    ' Table: WebsiteInfo
    '
    Public Class cWebsiteInfo
        Inherits cTable
        Public WebsiteInfoID, WebsiteName_AR, WebsiteName_EN, AddressAR, AddressEN, Hotline, Mobile, Phone, Logo, Domain, BCC_Emails, Sender_Email, AboutMailEn, AboutMailAr, Map, FacebookBlugen, UserID_Add, Date_Add, UserID_Edit, Date_Edit As cField

        Public Sub New(ByVal APage As AspNetMakerPage)
            MyBase.New(APage, "WebsiteInfo")
            WebsiteInfoID = AddField("WebsiteInfoID", 3, isKey:=True)
            WebsiteName_AR = AddField("WebsiteName_AR", 202)
            WebsiteName_EN = AddField("WebsiteName_EN", 202)
            AddressAR = AddField("AddressAR", 202)
            AddressEN = AddField("AddressEN", 202)
            Hotline = AddField("Hotline", 202)
            Mobile = AddField("Mobile", 202)
            Phone = AddField("Phone", 202)
            ' Without a column argument the column equals the name, so the input is "x_Logo" and
            ' the column is [Logo].
            Logo = AddField("Logo", 202, isUpload:=True)
            Domain = AddField("Domain", 202)
            BCC_Emails = AddField("BCC_Emails", 202)
            Sender_Email = AddField("Sender_Email", 202)
            AboutMailEn = AddField("AboutMailEn", 203)
            AboutMailAr = AddField("AboutMailAr", 203)
            Map = AddField("Map", 203)
            FacebookBlugen = AddField("FacebookBlugen", 203)
            UserID_Add = AddField("UserID_Add", 3)
            Date_Add = AddField("Date_Add", 135, 11)
            UserID_Edit = AddField("UserID_Edit", 3)
            Date_Edit = AddField("Date_Edit", 135, 11)
        End Sub
    End Class

End Class
