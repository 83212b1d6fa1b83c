Partial Public Class login
    Inherits AspNetMaker9_Travel_System_Centralized

    ''' <summary>
    ''' The page object for this request: built in Page_Load, registered as CurrentPage, and
    ''' disposed in Page_Unload.
    ''' </summary>
    Public login_page As clogin

    '
    '  Page Load event
    '
    Protected Sub Page_Load(ByVal sender As Object, ByVal e As EventArgs)
        login_page = New clogin(Me)
        CurrentPage = login_page

        ' Page init
        login_page.Page_Init()

        ' Buffer output
        Response.Buffer = True
        ew_Header(False)

        ' Page main processing
        login_page.Page_Main()
    End Sub

    '
    '  Page Unload event
    '
    Protected Sub Page_Unload(ByVal sender As Object, ByVal e As EventArgs)
        If (login_page IsNot Nothing) Then
            login_page.Dispose()
        End If
    End Sub

    '
    ' Page class
    '
    Public Class clogin
        Inherits AspNetMakerPage
        Implements IDisposable

        Public Username As String = ""
        Public LoginType As String = ""

        ''' <summary>
        ''' Records this page's identifiers and creates the shared Language object only when none
        ''' exists yet.
        ''' </summary>
        Public Sub New(ByRef APage As AspNetMaker9_Travel_System_Centralized)
            m_ParentPage = APage
            m_Page = Me
            m_PageID = "login"
            m_PageObjName = "login_page"
            m_PageObjTypeName = "clogin"

            ' Language object
            If Language Is Nothing Then
                Language = New cLanguage(Me)
            End If
        End Sub

        ''' <summary>
        ''' Must run before Page_Main, which reads the Security and ObjForm objects made here.
        ''' </summary>
        Public Sub Page_Init()
            Security = New cAdvancedSecurity(Me)
            ObjForm = New cFormObj
            ParentPage.Page_Loading()
        End Sub

        Public Sub Dispose() Implements IDisposable.Dispose
            Page_Terminate("")
        End Sub

        ''' <summary>
        ''' Always raises Page_Unloaded. Only a non-empty url clears the buffered output and
        ''' redirects; clearing works because Page_Load turns buffering on. Dispose calls this with
        ''' an empty url, so unloading never redirects.
        ''' </summary>
        Public Sub Page_Terminate(ByVal url As String)
            ParentPage.Page_Unloaded()
            If ew_NotEmpty(url) Then
                System.Web.HttpContext.Current.Response.Clear()
                System.Web.HttpContext.Current.Response.Redirect(url)
            End If
        End Sub

        '
        ' Page main processing: a posted user name and password log in, and the visitor goes back
        ' to the page that sent him here, or else to the first list he may see
        '
        Public Sub Page_Main()
            ' A request without a username field, such as the first visit, does nothing here. The
            ' name is trimmed but the password is not, and a type of "a" is passed to ValidateUser
            ' as True.
            If ObjForm.HasValue("username") Then
                Username = ObjForm.GetValue("username").Trim()
                Dim sPassword As String = ObjForm.GetValue("password")
                LoginType = ObjForm.GetValue("type")
                If Username = "" Then
                    FailureMessage = Language.Phrase("EnterUid")
                ElseIf sPassword = "" Then
                    FailureMessage = Language.Phrase("EnterPwd")
                ElseIf Security.ValidateUser(Username, sPassword, LoginType = "a") Then
                    ' The page recorded in LastUrl wins. Otherwise the first table in the fixed
                    ' order that AllowList permits is chosen, so a user allowed ClientCompany and
                    ' WebsiteInfo lands on ClientCompanylist.aspx. With no table allowed, the
                    ' login page itself is used.
                    Dim sUrl As String = Security.LastUrl
                    If sUrl = "" Then
                        For Each sTable As String In New String() {"ApplicationServices", "ClientCompany", "CompanyApplicationServices", "WebsiteInfo"}
                            If Security.AllowList(sTable) Then
                                sUrl = sTable & "list.aspx"
                                Exit For
                            End If
                        Next
                    End If
                    If sUrl = "" Then sUrl = "login.aspx"
                    Page_Terminate(sUrl)
                Else
                    FailureMessage = Language.Phrase("InvalidUidPwd")
                End If
            End If
        End Sub

        ''' <summary>
        ''' Reads and appends to one session key. The setter adds the new text to what is stored
        ''' through ew_AddMessage instead of replacing it, so messages pile up until ShowMessage
        ''' shows them.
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

        Public Sub ShowMessage()
            Dim sErrorMessage As String = FailureMessage
            If ew_NotEmpty(sErrorMessage) Then
                ew_Write("<p class=""ewErrorMessage"">" & sErrorMessage & "</p>")
                ' Clearing the key after writing makes each message appear once.
                ew_Session("Travel_System_Centralized_Failure_Message") = ""
            End If
        End Sub
    End Class

End Class
