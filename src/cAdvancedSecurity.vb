'
' Login state and user-level permissions.
'
Partial Public Class AspNetMaker9_Travel_System_Centralized

    ' Permission bits of UserLevelPermissions.Permission
    Public Const EW_ALLOW_ADD As Integer = 1
    ''' <summary>
    ''' Each right is a separate bit, so a Permission of 13 (1 + 4 + 8) allows add, edit and list,
    ''' but not delete, view or search.
    ''' </summary>
    Public Const EW_ALLOW_DELETE As Integer = 2
    Public Const EW_ALLOW_EDIT As Integer = 4
    Public Const EW_ALLOW_LIST As Integer = 8
    Public Const EW_ALLOW_VIEW As Integer = 16
    Public Const EW_ALLOW_SEARCH As Integer = 32
    ''' <summary>
    ''' TablePermission returns -1 for this level; -1 has every bit set, so each Can and Allow check
    ''' is true for it.
    ''' </summary>
    Public Const EW_USER_LEVEL_ADMIN As Integer = -1
    ''' <summary>
    ''' ValidateUser writes the cookie of this name and AutoLogin reads it back.
    ''' </summary>
    Public Const EW_COOKIE_NAME As String = "Travel_System_Centralized"

    Public Class cAdvancedSecurity
        Private m_Page As AspNetMakerPage
        ''' <summary>
        ''' Holds the result of the last LoadCurrentUserLevel call; it is 0 until then, so every Can
        ''' property reports False.
        ''' </summary>
        Private m_Permission As Integer
        ''' <summary>
        ''' Filled only by LoadUserID, from the session value that ValidateUser stores.
        ''' </summary>
        Public CurrentUserID As Object

        Public Sub New(ByVal APage As AspNetMakerPage)
            m_Page = APage
        End Sub

        ''' <summary>
        ''' Keys are EW_SESSION_PREFIX followed by the name, with no table part, so they do not
        ''' share entries with the table keys built by cTable.SessionKey.
        ''' </summary>
        Private Shared Property SessionValue(ByVal name As String) As Object
            Get
                Return ew_Session(EW_SESSION_PREFIX & name)
            End Get
            Set(ByVal v As Object)
                ew_Session(EW_SESSION_PREFIX & name) = v
            End Set
        End Property

        Public Function IsLoggedIn() As Boolean
            ' Only ValidateUser sets Status to "login", so this stays false until a password check
            ' succeeds in this session.
            Return ew_SameStr(SessionValue("Status"), "login")
        End Function

        Public ReadOnly Property CurrentUserName() As String
            Get
                Return Convert.ToString(SessionValue("UserName"))
            End Get
        End Property

        Public ReadOnly Property CurrentUserLevel() As Integer
            Get
                Return ew_ConvertToInt(SessionValue("UserLevel"))
            End Get
        End Property

        ' The URL that sent a visitor to the login page
        Public Sub SaveLastUrl()
            ' RawUrl keeps both the path and the query string, so a return after login reaches the
            ' same request.
            SessionValue("LastUrl") = HttpContext.Current.Request.RawUrl
        End Sub

        Public ReadOnly Property LastUrl() As String
            Get
                Return Convert.ToString(SessionValue("LastUrl"))
            End Get
        End Property

        ' The token that a remembered login keeps in its cookie
        Private Shared Function LoginToken(ByVal userName As String, ByVal password As String) As String
            ' The token depends on the password, so AutoLogin, which recomputes it from the stored
            ' password, stops matching once the password changes.
            Return cTEA.Encrypt(userName & vbTab & password, EW_RANDOM_KEY)
        End Function

        ' Checks the user name and password; on success the session holds the user, and with
        ' autologin a cookie lets AutoLogin log in again
        Public Function ValidateUser(ByVal userName As String, ByVal password As String, ByVal autologin As Boolean) As Boolean
            Dim row As OrderedDictionary = Nothing
            Using c As New cConnection
                Dim cmd As New SqlCommand("SELECT [UserID], [UserName], [Password], [UserLevel] FROM [dbo].[Users] WHERE [UserName] = @UserName", c.Conn)
                cmd.Parameters.AddWithValue("@UserName", userName)
                Using dr As SqlDataReader = cmd.ExecuteReader()
                    ' Only the first matching row is read.
                    If dr.Read() Then row = c.GetRow(dr)
                End Using
            End Using
            ' The password comparison is ordinal and case-sensitive; when it fails, nothing in the
            ' session is changed.
            If row Is Nothing OrElse Not String.Equals(Convert.ToString(row("Password")), password) Then Return False
            SessionValue("Status") = "login"
            SessionValue("UserID") = row("UserID")
            SessionValue("UserName") = row("UserName")
            ' Stored as an integer so that CurrentUserLevel and TablePermission compare numbers.
            SessionValue("UserLevel") = ew_ConvertToInt(row("UserLevel"))
            If autologin Then
                Dim cookie As New HttpCookie(EW_COOKIE_NAME)
                ' The cookie keeps the user name exactly as the caller passed it, and AutoLogin
                ' later queries with that value.
                cookie("UserName") = userName
                cookie("Token") = LoginToken(userName, password)
                ' The cookie expires a year from the start of today, not from the current time.
                cookie.Expires = Today.AddDays(365)
                cookie.HttpOnly = True
                HttpContext.Current.Response.Cookies.Add(cookie)
            End If
            Return True
        End Function

        ' Logs in again from the cookie of a remembered login
        Public Sub AutoLogin()
            Dim cookie As HttpCookie = HttpContext.Current.Request.Cookies(EW_COOKIE_NAME)
            ' Without the cookie or its user name nothing happens, and the visitor stays logged
            ' out.
            If cookie Is Nothing OrElse ew_Empty(cookie("UserName")) Then Return
            Dim sUserName As String = cookie("UserName")
            Dim sPassword As Object
            Using c As New cConnection
                Dim cmd As New SqlCommand("SELECT [Password] FROM [dbo].[Users] WHERE [UserName] = @UserName", c.Conn)
                cmd.Parameters.AddWithValue("@UserName", sUserName)
                sPassword = cmd.ExecuteScalar()
            End Using
            ' The login is completed through ValidateUser with autologin False, so the existing
            ' cookie is neither replaced nor extended.
            If ew_NotEmpty(sPassword) AndAlso LoginToken(sUserName, sPassword) = cookie("Token") Then ValidateUser(sUserName, sPassword, False)
        End Sub

        ' Rights of a user level on a table
        Private Function TablePermission(ByVal tableName As String) As Integer
            ' A visitor who is not logged in gets 0, so every right is denied.
            If Not IsLoggedIn() Then Return 0
            If CurrentUserLevel = EW_USER_LEVEL_ADMIN Then Return -1
            Using c As New cConnection
                Dim cmd As New SqlCommand("SELECT [Permission] FROM [dbo].[UserLevelPermissions] WHERE [UserLevelID] = @UserLevelID AND [TableName] = @TableName", c.Conn)
                cmd.Parameters.AddWithValue("@UserLevelID", CurrentUserLevel)
                cmd.Parameters.AddWithValue("@TableName", tableName)
                Return ew_ConvertToInt(cmd.ExecuteScalar())
            End Using
        End Function

        Public Sub LoadCurrentUserLevel(ByVal tableName As String)
            ' Caches the rights for one table so the Can properties need no further query; the
            ' Allow functions instead query on each call and may name any table.
            m_Permission = TablePermission(tableName)
        End Sub

        Public ReadOnly Property CanAdd() As Boolean
            Get
                ' With m_Permission 13, 13 And 1 is 1, so this is True, while CanDelete gets 13
                ' And 2 = 0.
                Return (m_Permission And EW_ALLOW_ADD) <> 0
            End Get
        End Property

        Public ReadOnly Property CanDelete() As Boolean
            Get
                Return (m_Permission And EW_ALLOW_DELETE) <> 0
            End Get
        End Property

        Public ReadOnly Property CanEdit() As Boolean
            Get
                Return (m_Permission And EW_ALLOW_EDIT) <> 0
            End Get
        End Property

        Public ReadOnly Property CanList() As Boolean
            Get
                Return (m_Permission And EW_ALLOW_LIST) <> 0
            End Get
        End Property

        Public ReadOnly Property CanView() As Boolean
            Get
                Return (m_Permission And EW_ALLOW_VIEW) <> 0
            End Get
        End Property

        Public ReadOnly Property CanSearch() As Boolean
            Get
                Return (m_Permission And EW_ALLOW_SEARCH) <> 0
            End Get
        End Property

        Public Function AllowAdd(ByVal tableName As String) As Boolean
            Return (TablePermission(tableName) And EW_ALLOW_ADD) <> 0
        End Function

        Public Function AllowEdit(ByVal tableName As String) As Boolean
            Return (TablePermission(tableName) And EW_ALLOW_EDIT) <> 0
        End Function

        Public Function AllowList(ByVal tableName As String) As Boolean
            Return (TablePermission(tableName) And EW_ALLOW_LIST) <> 0
        End Function

        Public Sub LoadUserID()
            CurrentUserID = SessionValue("UserID")
        End Sub

        ' Table Permission Loading event
        Public Sub TablePermission_Loading()
        End Sub

        ' Table Permission Loaded event
        Public Sub TablePermission_Loaded()
        End Sub

        ' User ID Loading event
        Public Sub UserID_Loading()
        End Sub

        ' User ID Loaded event
        Public Sub UserID_Loaded()
        End Sub
    End Class

End Class
