Partial Public Class login
    Inherits AspNetMaker9_Travel_System_Centralized

    '
    ' Page class
    '
    Public login As clogin

    '
    ' Page Load event
    '
    Protected Sub Page_Load(ByVal sender As Object, ByVal e As System.EventArgs)
        login = New clogin(Me)
        CurrentPage = login
        login.Page_Init()
        Response.Buffer = True

        ' Write header
        ew_Header(False)

        ' Page main processing
        login.Page_Main()
    End Sub

    '
    ' Page Unload event
    '
    Protected Sub Page_Unload(ByVal sender As Object, ByVal e As System.EventArgs)
        If login IsNot Nothing Then
            login.Dispose()
        End If
    End Sub

    '
    ' Page class for login page
    '
    Public Class clogin
        Inherits AspNetMakerPage
        Implements IDisposable

        Public Username As String = ""
        Public Message As String = ""

        '
        ' Show Message
        '
        Sub ShowMessage()
            If ew_NotEmpty(Message) Then ew_Write("<p class=""ewErrorMessage"">" & Message & "</p>")
        End Sub

        '
        ' Table class (for UserLevel table)
        '
        Public Property Users() As cUsers
            Get
                Return ParentPage.Users
            End Get
            Set(ByVal v As cUsers)
                ParentPage.Users = v
            End Set
        End Property

        '
        ' Page Class constructor
        '
        Sub New(ByRef APage As AspNetMaker9_Travel_System_Centralized)
            m_ParentPage = APage
            m_Page = Me
            m_PageID = "login"
            m_PageObjName = "login"
            m_PageObjTypeName = "clogin"
            If (Language Is Nothing) Then
                Language = New cLanguage(Me)
            End If
            If (Users Is Nothing) Then
                Users = New cUsers(Me)
            End If
            If (Conn Is Nothing) Then
                Conn = New cConnection
            End If
        End Sub

        '
        ' Page_Init
        '
        Sub Page_Init()
            Security = New cAdvancedSecurity(Me)
            ParentPage.Page_Loading()
        End Sub

        '
        ' Page Dispose
        '
        Public Sub Dispose() Implements IDisposable.Dispose
            Page_Terminate("")
        End Sub

        '
        ' Page Terminate
        '
        Sub Page_Terminate(ByVal url As String)
            ParentPage.Page_Unloaded()
            Conn.Dispose()
            Users.Dispose()
            If (ew_NotEmpty(url)) Then
                System.Web.HttpContext.Current.Response.Clear()
                System.Web.HttpContext.Current.Response.Redirect(url)
            End If
        End Sub

        '
        ' Page Main: validate the posted user name and password, then return to the last URL
        '
        Sub Page_Main()
            If System.Web.HttpContext.Current.Request.HttpMethod <> "POST" Then Exit Sub
            Username = ew_Post("username")
            Dim sPassword As String = ew_Post("password")
            If ew_Empty(Username) Then
                Message = Language.Phrase("EnterUid")
            ElseIf ew_Empty(sPassword) Then
                Message = Language.Phrase("EnterPwd")
            ElseIf Security.ValidateUser(Username, sPassword, False, ew_Post("rememberme") <> "") Then
                Dim sReturnUrl As String = Security.LastUrl
                If ew_Empty(sReturnUrl) Then sReturnUrl = "Userslist.aspx"
                Page_Terminate(sReturnUrl)
            Else
                Message = Language.Phrase("InvalidUidPwd")
            End If
        End Sub
    End Class
End Class
