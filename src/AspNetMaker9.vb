'
' Common base page of the site: the table objects, language and security objects that a page and
' its page object share, the views' markup resource, and the shared ew_* functions.
'
Partial Public Class AspNetMaker9_Travel_System_Centralized
    Inherits System.Web.UI.Page
    Implements SessionState.IRequiresSessionState

    ' Table objects, shared by the page and its page object
    Public Agents As cAgents
    ''' <summary>
    ''' Public fields of the base page, read directly by the views of each page.
    ''' </summary>
    Public Users As cUsers
    Public ApplicationServices As cApplicationServices
    Public ClientCompany As cClientCompany
    Public CompanyApplicationServices As cCompanyApplicationServices
    Public CompanyApplicationServices_Archive As cCompanyApplicationServices_Archive
    Public CompanyBranchContactDictionary As cCompanyBranchContactDictionary
    Public UploadFiles As cUploadFiles
    Public WebsiteInfo As cWebsiteInfo

    ''' <summary>
    ''' AspNetMakerPage's Language, Security, Conn and CurrentTable properties read and write these
    ''' same fields, so a page object replacing one replaces it for the page too; the menu control
    ''' writes nothing while Security or Language is Nothing.
    ''' </summary>
    Public Language As cLanguage
    Public Security As cAdvancedSecurity
    Public CurrentPage As AspNetMakerPage
    Public CurrentTable As cTable
    Public Conn As cConnection

    ' Work variables of the views
    Public emptywrk As Boolean
    ''' <summary>
    ''' Scratch values used by the views while they render, kept as fields of the page.
    ''' </summary>
    Public selwrk As String
    Public alwrk As ArrayList
    Public odwrk As OrderedDictionary
    Public sSqlWrk As String
    Public sWhereWrk As String

    Public Const EW_DEBUG_ENABLED As Boolean = False
    ''' <summary>
    ''' Query parameter for the page number; the list pager's box uses the same name.
    ''' </summary>
    Public Const EW_PAGE_NO As String = "pageno"
    ''' <summary>
    ''' Parameter for the records-per-page choice; the pager's select uses the same name.
    ''' </summary>
    Public Const EW_TABLE_REC_PER_PAGE As String = "RecPerPage"
    Public Const EW_RANDOM_KEY As String = "Yb3tRk9QzW2mHc7x"
    ''' <summary>
    ''' Prefix for session keys, e.g. CurrentUserID reads "Travel_System_Centralized_UserID".
    ''' </summary>
    Public Const EW_SESSION_PREFIX As String = "Travel_System_Centralized_"

    ' Global Page Loading event
    Public Sub Page_Loading()
    End Sub

    ' Global Page Unloaded event
    Public Sub Page_Unloaded()
    End Sub

#Region "Views' markup resource"
    ' The views' static markup is one UTF-8 file embedded in the assembly; the views write slices
    ' of it by byte offset and length.
    Private Shared m_Markup As Byte()
    ''' <summary>
    ''' Per-instance pointer to the markup bytes, set by SetStringResourcePointer; the shared
    ''' m_Markup holds the only copy.
    ''' </summary>
    Private m_StringResource As Byte()

    Protected Shadows Function ReadStringResource() As Object
        ' The embedded "markup.txt" is read once per app domain and then served from m_Markup.
        If m_Markup Is Nothing Then
            Using s As Stream = GetType(AspNetMaker9_Travel_System_Centralized).Assembly.GetManifestResourceStream("markup.txt")
                Dim ms As New MemoryStream
                s.CopyTo(ms)
                m_Markup = ms.ToArray()
            End Using
        End If
        Return m_Markup
    End Function

    Protected Shadows Sub SetStringResourcePointer(ByVal stringResourcePointer As Object, ByVal maxResourceOffset As Integer)
        m_StringResource = stringResourcePointer
    End Sub

    ''' <summary>
    ''' Offset and size count bytes in m_StringResource, so they must fall on UTF-8 character
    ''' boundaries, and SetStringResourcePointer must have run first.
    ''' </summary>
    Protected Shadows Sub WriteUTF8ResourceString(ByVal output As HtmlTextWriter, ByVal offset As Integer, ByVal size As Integer, ByVal fAsciiOnly As Boolean)
        output.Write(System.Text.Encoding.UTF8.GetString(m_StringResource, offset, size))
    End Sub
#End Region

#Region "Per-request globals"
    ''' <summary>
    ''' Values live in HttpContext.Items under "ew_" plus the name, so each lasts one request and no
    ''' two requests share one; gsExport, for example, is kept under "ew_Export".
    ''' </summary>
    Private Shared Property RequestItem(ByVal name As String) As Object
        Get
            Return HttpContext.Current.Items("ew_" & name)
        End Get
        Set(ByVal v As Object)
            HttpContext.Current.Items("ew_" & name) = v
        End Set
    End Property

    Public Shared Property gsExport As String
        Get
            ' Convert.ToString turns an unset item into "", so these properties read "" rather
            ' than Nothing before anything is set.
            Return Convert.ToString(RequestItem("Export"))
        End Get
        Set(ByVal v As String)
            RequestItem("Export") = v
        End Set
    End Property

    Public Shared Property gsExportFile As String
        Get
            Return Convert.ToString(RequestItem("ExportFile"))
        End Get
        Set(ByVal v As String)
            RequestItem("ExportFile") = v
        End Set
    End Property

    Public Shared Property gsFormError As String
        Get
            Return Convert.ToString(RequestItem("FormError"))
        End Get
        Set(ByVal v As String)
            RequestItem("FormError") = v
        End Set
    End Property

    Public Shared Property gsSearchError As String
        Get
            Return Convert.ToString(RequestItem("SearchError"))
        End Get
        Set(ByVal v As String)
            RequestItem("SearchError") = v
        End Set
    End Property

    Public Shared Property sLookupTblFilter As String
        Get
            Return Convert.ToString(RequestItem("LookupTblFilter"))
        End Get
        Set(ByVal v As String)
            RequestItem("LookupTblFilter") = v
        End Set
    End Property

    ' The logged-in user's UserID, as the login stored it
    Public Shared Function CurrentUserID() As Object
        ' Nothing until a value has been stored under that session key.
        Return ew_Session(EW_SESSION_PREFIX & "UserID")
    End Function
#End Region

#Region "Page object base"
    ''' <summary>
    ''' Base of the page objects: it keeps the parent page and forwards Language, Security, Conn and
    ''' CurrentTable to its fields, so m_ParentPage must be set before any of them is used.
    ''' </summary>
    Public Class AspNetMakerPage
        Protected m_ParentPage As AspNetMaker9_Travel_System_Centralized
        Protected m_Page As AspNetMakerPage
        Protected m_PageID As String
        Protected m_PageObjName As String
        Protected m_PageObjTypeName As String
        Protected m_TableName As String
        Protected m_Table As cTable
        Public ObjForm As cFormObj

        Public ReadOnly Property ParentPage() As AspNetMaker9_Travel_System_Centralized
            Get
                Return m_ParentPage
            End Get
        End Property

        Public ReadOnly Property PageID() As String
            Get
                Return m_PageID
            End Get
        End Property

        Public ReadOnly Property PageObjName() As String
            Get
                Return m_PageObjName
            End Get
        End Property

        Public ReadOnly Property TableName() As String
            Get
                Return m_TableName
            End Get
        End Property

        Public Property Language() As cLanguage
            Get
                Return m_ParentPage.Language
            End Get
            Set(ByVal v As cLanguage)
                m_ParentPage.Language = v
            End Set
        End Property

        Public Property Security() As cAdvancedSecurity
            Get
                Return m_ParentPage.Security
            End Get
            Set(ByVal v As cAdvancedSecurity)
                m_ParentPage.Security = v
            End Set
        End Property

        Public Property Conn() As cConnection
            Get
                Return m_ParentPage.Conn
            End Get
            Set(ByVal v As cConnection)
                m_ParentPage.Conn = v
            End Set
        End Property

        Public Property CurrentTable() As cTable
            Get
                Return m_ParentPage.CurrentTable
            End Get
            Set(ByVal v As cTable)
                m_ParentPage.CurrentTable = v
            End Set
        End Property
    End Class
#End Region

#Region "Request, response and session"
    Public Shared Function ew_Get(ByVal name As String) As String
        ' A parameter absent from the query string gives "" instead of Nothing; ew_Post below does
        ' the same for the form.
        Return If(HttpContext.Current.Request.QueryString(name), "")
    End Function

    Public Shared Function ew_Post(ByVal name As String) As String
        Return If(HttpContext.Current.Request.Form(name), "")
    End Function

    Public Shared Property ew_Session(ByVal name As String) As Object
        Get
            Return HttpContext.Current.Session(name)
        End Get
        Set(ByVal v As Object)
            HttpContext.Current.Session(name) = v
        End Set
    End Property

    Public Shared Sub ew_Write(ByVal value As Object)
        HttpContext.Current.Response.Write(value)
    End Sub

    Public Shared Sub ew_End()
        ' Response.End stops the response by aborting the request's thread, so code after the call
        ' does not run.
        HttpContext.Current.Response.End()
    End Sub

    ' Response headers: UTF-8, and no caching unless asked for
    Public Shared Sub ew_Header(ByVal cache As Boolean)
        Dim r As HttpResponse = HttpContext.Current.Response
        If Not cache Then
            ' Without caching, the response is marked both no-cache and no-store; the encoding is
            ' set to UTF-8 either way.
            r.Cache.SetCacheability(HttpCacheability.NoCache)
            r.Cache.SetNoStore()
        End If
        r.ContentEncoding = System.Text.Encoding.UTF8
        r.Charset = "utf-8"
    End Sub

    ' File name of the current page, e.g. "Agentsedit.aspx"
    Public Shared Function ew_CurrentPage() As String
        ' Only the last path segment is kept: a request for /Admin/Agentsedit.aspx gives
        ' "Agentsedit.aspx".
        Return Path.GetFileName(HttpContext.Current.Request.Path)
    End Function

    ' Current page with its query string
    Public Shared Function ew_CurrentUrl() As String
        ' Url.Query keeps its leading "?", or is "" when there is none, so "Agentsedit.aspx?x=1"
        ' or plain "Agentsedit.aspx" results.
        Return ew_CurrentPage() & HttpContext.Current.Request.Url.Query
    End Function

    ' Full URL of a link relative to the current page
    Public Shared Function ew_ConvertFullUrl(ByVal url As String) As String
        ' Empty, absolute ("://") and mailto: links come back unchanged; anything else is resolved
        ' against the current request, so "Agentsedit.aspx" requested from a page under /Admin/
        ' gives the same scheme and host with /Admin/Agentsedit.aspx.
        If url = "" OrElse url.Contains("://") OrElse url.StartsWith("mailto:") Then Return url
        Return New Uri(HttpContext.Current.Request.Url, url).ToString()
    End Function
#End Region

#Region "Values"
    Public Shared Function ew_Empty(ByVal value As Object) As Boolean
        ' Nothing, DBNull and any value whose text is "" count as empty; " " and 0 do not.
        Return value Is Nothing OrElse IsDBNull(value) OrElse Convert.ToString(value) = ""
    End Function

    Public Shared Function ew_NotEmpty(ByVal value As Object) As Boolean
        Return Not ew_Empty(value)
    End Function

    Public Shared Function ew_SameStr(ByVal v1 As Object, ByVal v2 As Object) As Boolean
        ' Both sides are trimmed and compared by exact case; Nothing becomes "", so Nothing, ""
        ' and "  " all match.
        Return String.Equals(Convert.ToString(v1).Trim(), Convert.ToString(v2).Trim())
    End Function

    Public Shared Function ew_SameText(ByVal v1 As Object, ByVal v2 As Object) As Boolean
        Return String.Equals(Convert.ToString(v1).Trim(), Convert.ToString(v2).Trim(), StringComparison.OrdinalIgnoreCase)
    End Function

    Public Shared Function ew_ConvertToInt(ByVal value As Object) As Integer
        Try
            ' Any value Convert.ToInt32 rejects, such as "abc" or a number out of range, gives 0;
            ' a fraction is rounded to the nearest even integer, e.g. 2.5 gives 2.
            Return Convert.ToInt32(value)
        Catch
            Return 0
        End Try
    End Function

    Public Shared Function ew_ConvertToBool(ByVal value As Object) As Boolean
        If ew_Empty(value) Then Return False
        ' Booleans pass through; text is true for "1", "true", "y", "yes" in any case, or any
        ' non-zero number such as "2" or "-0.5", and false for "0", "no" and the rest.
        If TypeOf value Is Boolean Then Return value
        Dim s As String = Convert.ToString(value).Trim()
        Return s = "1" OrElse ew_SameText(s, "true") OrElse ew_SameText(s, "y") OrElse ew_SameText(s, "yes") OrElse (IsNumeric(s) AndAlso Val(s) <> 0)
    End Function

    Public Shared Function ew_IsArrayList(ByVal value As Object) As Boolean
        Return TypeOf value Is ArrayList
    End Function

    ' Adds a message to a message list, one line each
    Public Shared Sub ew_AddMessage(ByRef msg As String, ByVal msgtoadd As String)
        ' Messages are joined with "<br />"; an empty message is ignored and the list is left as
        ' it was.
        If ew_Empty(msgtoadd) Then Return
        If ew_NotEmpty(msg) Then msg &= "<br />"
        msg &= msgtoadd
    End Sub

    ' Joins a filter to a filter with AND
    Public Shared Sub ew_AddFilter(ByRef filter As String, ByVal newfilter As String)
        ' Adding "x=1" to "" gives "x=1"; adding "y=2" then gives "(x=1) AND (y=2)", and a third
        ' filter wraps that whole text again.
        If ew_Empty(newfilter) Then Return
        If ew_NotEmpty(filter) Then
            filter = "(" & filter & ") AND (" & newfilter & ")"
        Else
            filter = newfilter
        End If
    End Sub

    ' A value for a quoted SQL literal
    Public Shared Function ew_AdjustSql(ByVal value As Object) As String
        ' The value is trimmed and each single quote doubled, e.g. O'Neil becomes O''Neil; the
        ' caller adds the surrounding quotes.
        Return Convert.ToString(value).Trim().Replace("'", "''")
    End Function

    Public Shared Function ew_HtmlEncode(ByVal value As Object) As String
        Return HttpUtility.HtmlEncode(Convert.ToString(value))
    End Function

    ' A value inside a double-quoted JavaScript string
    Public Shared Function ew_JsEncode2(ByVal value As Object) As String
        ' Backslashes are escaped first so the ones added for quotes and line breaks are not
        ' doubled; single quotes are left as they are.
        Return Convert.ToString(value).Replace("\", "\\").Replace("""", "\""").Replace(vbCr, "\r").Replace(vbLf, "\n")
    End Function

    Public Shared Function ew_UrlEncode(ByVal value As Object) As String
        Return HttpUtility.UrlEncode(Convert.ToString(value))
    End Function

    Public Shared Function ew_BtnCaption(ByVal caption As String) As String
        Return caption
    End Function

    ' Sets attributes, e.g. ew_SetAttr(RowAttrs, {{"onclick", "..."}})
    Public Shared Sub ew_SetAttr(ByVal attrs As IDictionary, ByVal values As String(,))
        ' values has one row per attribute, name in column 0 and value in column 1; an existing
        ' key is overwritten.
        For i As Integer = 0 To values.GetUpperBound(0)
            attrs(values(i, 0)) = values(i, 1)
        Next
    End Sub
#End Region

#Region "Dates and checks"
    ' Date formats: 7 is dd/MM/yyyy and 11 is dd/MM/yyyy HH:mm:ss; other numbers leave the value as is
    Private Shared Function DateFormatOf(ByVal fmt As Integer) As String
        ' Callers take Nothing to mean "leave the value unchanged".
        Select Case fmt
            Case 7 : Return "dd/MM/yyyy"
            Case 11 : Return "dd/MM/yyyy HH:mm:ss"
        End Select
        Return Nothing
    End Function

    Public Shared Function ew_FormatDateTime(ByVal value As Object, ByVal fmt As Integer) As Object
        If ew_Empty(value) OrElse DateFormatOf(fmt) Is Nothing Then Return value
        Dim dt As DateTime
        If TypeOf value Is DateTime Then
            dt = value
        ElseIf Not DateTime.TryParse(Convert.ToString(value), Globalization.CultureInfo.InvariantCulture, Globalization.DateTimeStyles.None, dt) Then
            Return value
        End If
        Return dt.ToString(DateFormatOf(fmt), Globalization.CultureInfo.InvariantCulture)
    End Function

    ' Reverse of ew_FormatDateTime: a date as the database takes it (yyyy-MM-dd[ HH:mm:ss])
    Public Shared Function ew_UnformatDateTime(ByVal value As Object, ByVal fmt As Integer) As Object
        If ew_Empty(value) OrElse DateFormatOf(fmt) Is Nothing Then Return value
        Dim dt As DateTime
        Dim formats As String() = {"dd/MM/yyyy", "d/M/yyyy", "dd/MM/yyyy HH:mm:ss", "d/M/yyyy H:m:s", "d/M/yyyy H:m"}
        If Not DateTime.TryParseExact(Convert.ToString(value).Trim(), formats, Globalization.CultureInfo.InvariantCulture, Globalization.DateTimeStyles.None, dt) Then Return value
        ' Format 7 yields the date alone and drops any time; format 11 keeps the time.
        Return dt.ToString(IIf(fmt = 7, "yyyy-MM-dd", "yyyy-MM-dd HH:mm:ss"), Globalization.CultureInfo.InvariantCulture)
    End Function

    Public Shared Function ew_CurrentDateTime() As DateTime
        ' The current time is truncated to whole seconds.
        Return New DateTime(Now.Year, Now.Month, Now.Day, Now.Hour, Now.Minute, Now.Second)
    End Function

    Public Shared Function ew_CheckInteger(ByVal value As String) As Boolean
        ' Empty counts as valid; otherwise the trimmed text must be an optional sign followed by
        ' digits only.
        Return ew_Empty(value) OrElse Text.RegularExpressions.Regex.IsMatch(value.Trim(), "^[+-]?\d+$")
    End Function

    ' A day-first date (dd/mm/yyyy), with an optional time
    Public Shared Function ew_CheckEuroDate(ByVal value As String) As Boolean
        If ew_Empty(value) Then Return True
        ' Format 11 accepts all five day-first patterns; a parse that succeeds returns new text,
        ' which differs from the input, while a failure returns the input itself, so Equals
        ' decides the result.
        Return Not ew_UnformatDateTime(value, 11).Equals(value)
    End Function
#End Region

#Region "Search"
    ' SQL for one field of the advanced search: "value" with its operator, and a second value
    ' joined by the condition (AND/OR); BETWEEN takes both values
    Public Shared Function ew_GetSearchSql(ByVal Fld As cField, ByVal FldVal As String, ByVal FldOpr As String, ByVal FldCond As String, ByVal FldVal2 As String, ByVal FldOpr2 As String) As String
        Dim sSql As String = ""
        ' BETWEEN needs both values, each quoted as for "="; with either one missing no condition
        ' is made.
        If FldOpr = "BETWEEN" Then
            If ew_NotEmpty(FldVal) AndAlso ew_NotEmpty(FldVal2) Then
                sSql = Fld.FldExpression & " BETWEEN " & SearchValue(Fld, FldVal, "=") & " AND " & SearchValue(Fld, FldVal2, "=")
            End If
            Return sSql
        End If
        Dim sSql1 As String = SearchClause(Fld, FldVal, FldOpr)
        Dim sSql2 As String = SearchClause(Fld, FldVal2, FldOpr2)
        If sSql1 <> "" AndAlso sSql2 <> "" Then
            ' Both clauses present: they are joined by OR only when the condition is exactly "OR",
            ' otherwise by AND, and wrapped in parentheses; with one clause empty the other is
            ' returned alone.
            Return "(" & sSql1 & " " & IIf(FldCond = "OR", "OR", "AND") & " " & sSql2 & ")"
        End If
        Return sSql1 & sSql2
    End Function

    ' Multi-value search: any of the comma-separated values, each as LIKE
    Public Shared Function ew_GetMultiSearchSql(ByVal Fld As cField, ByVal FldVal As String) As String
        Dim sSql As String = ""
        ' "a, b" gives "<expr> LIKE '%a%' OR <expr> LIKE '%b%'"; empty items are skipped, and the
        ' result has no outer parentheses.
        For Each v As String In FldVal.Split(","c)
            Dim s As String = SearchClause(Fld, v.Trim(), "LIKE")
            If s <> "" Then sSql &= IIf(sSql = "", "", " OR ") & s
        Next
        Return sSql
    End Function

    Private Shared Function SearchClause(ByVal Fld As cField, ByVal FldVal As String, ByVal FldOpr As String) As String
        Select Case FldOpr
            ' IS NULL and IS NOT NULL ignore the value; any other operator with an empty value
            ' yields no clause.
            Case "IS NULL", "IS NOT NULL"
                Return Fld.FldExpression & " " & FldOpr
        End Select
        If ew_Empty(FldVal) Then Return ""
        ' A number field is searched only with a number
        If Fld.FldDataType = EW_DATATYPE_NUMBER AndAlso Not IsNumeric(FldVal) Then Return "(1=0)"
        ' STARTS WITH becomes LIKE here, and SearchValue adds only a trailing %.
        Return Fld.FldExpression & " " & IIf(FldOpr = "STARTS WITH", "LIKE", FldOpr) & " " & SearchValue(Fld, FldVal, FldOpr)
    End Function

    Private Shared Function SearchValue(ByVal Fld As cField, ByVal FldVal As String, ByVal FldOpr As String) As String
        Select Case FldOpr
            Case "LIKE", "NOT LIKE" : Return "'%" & ew_AdjustSql(FldVal) & "%'"
            Case "STARTS WITH" : Return "'" & ew_AdjustSql(FldVal) & "%'"
        End Select
        ' Number and boolean values go in without quotes but still with quotes doubled; all other
        ' types are quoted.
        If Fld.FldDataType = EW_DATATYPE_NUMBER OrElse Fld.FldDataType = EW_DATATYPE_BOOLEAN Then Return ew_AdjustSql(FldVal)
        Return "'" & ew_AdjustSql(FldVal) & "'"
    End Function
#End Region

#Region "Upload files"
    ' Upload folder: the physical folder (with a trailing separator), or its URL
    Public Shared Function ew_UploadPathEx(ByVal physical As Boolean, ByVal folder As String) As String
        folder = folder.Replace("\", "/").TrimStart("/"c)
        If folder <> "" AndAlso Not folder.EndsWith("/") Then folder &= "/"
        If physical Then Return Path.Combine(HttpRuntime.AppDomainAppPath, folder)
        ' The URL form prefixes the application's root virtual path, e.g. "/uploads/" for an
        ' application at the site root.
        Return VirtualPathUtility.ToAbsolute("~/") & folder
    End Function

    ' A file name not yet used in the folder: "a.txt", then "a(1).txt", "a(2).txt" ...
    Public Shared Function ew_UploadFileNameEx(ByVal folder As String, ByVal fileName As String) As String
        ' Any folder part of the given name is dropped first, so only the bare file name is used.
        fileName = Path.GetFileName(fileName)
        Dim sName As String = Path.GetFileNameWithoutExtension(fileName), sExt As String = Path.GetExtension(fileName)
        Dim sNew As String = fileName
        Dim i As Integer = 0
        ' Numbers are tried from 1 upward until a free name is found: with a.txt and a(1).txt
        ' present the result is a(2).txt.
        Do While File.Exists(Path.Combine(folder, sNew))
            i += 1
            sNew = sName & "(" & i & ")" & sExt
        Loop
        Return sNew
    End Function

    Public Shared Sub ew_DeleteFile(ByVal filePath As String)
        ' A missing file is not an error; nothing happens.
        If File.Exists(filePath) Then File.Delete(filePath)
    End Sub

    ' Allowed upload file types, from the site's settings
    Public Shared Function ew_CheckFileType(ByVal fileName As String) As Boolean
        If ew_Empty(fileName) Then Return True
        ' The extension is compared without its dot and in lower case, so "Photo.JPG" gives "jpg";
        ' a name without an extension gives "".
        Dim sExt As String = Path.GetExtension(fileName).TrimStart("."c).ToLowerInvariant()
        Dim allowed As String = Configuration.ConfigurationManager.AppSettings("UploadAllowedFileExt")
        ' The setting is lowercased and split on commas, and each entry must equal the extension
        ' exactly, so it is written without spaces, e.g. "jpg,png".
        Return Array.IndexOf(allowed.ToLowerInvariant().Split(","c), sExt) >= 0
    End Function

    ' Temporary images are made only by exports that embed images; none of this site's exports do
    Public Shared Sub ew_DeleteTmpImages()
    End Sub
#End Region

End Class
