Imports System.Web
Imports System.Data.SqlClient

Partial Public Class AspNetMaker9_Travel_System_Centralized

    '
    ' Advanced security: sign-in against Users, rights per table from UserLevelPermissions
    ' (add 1, delete 2, edit 4, list 8); user level -1 is the administrator with every right
    '
    Public Class cAdvancedSecurity
        Private m_Permission As Integer

        Public Sub New(ByVal APage As AspNetMakerPage)
        End Sub

        Public ReadOnly Property IsLoggedIn() As Boolean
            Get
                Return ew_SameStr(ew_Session(EW_PROJECT_NAME & "_Status"), "login")
            End Get
        End Property

        Public ReadOnly Property CurrentUserLevel() As Integer
            Get
                Return ew_ConvertToInt(ew_Session(EW_PROJECT_NAME & "_UserLevel"))
            End Get
        End Property

        Public ReadOnly Property CurrentUserID() As Object
            Get
                Return ew_Session(EW_PROJECT_NAME & "_UserID")
            End Get
        End Property

        ' Remember-me token: a hash of the user name and the stored password
        Private Shared Function Token(ByVal usr As String, ByVal pwd As String) As String
            Using sha As System.Security.Cryptography.SHA256 = System.Security.Cryptography.SHA256.Create()
                Return Convert.ToBase64String(sha.ComputeHash(System.Text.Encoding.UTF8.GetBytes(usr & ":" & pwd)))
            End Using
        End Function

        '
        ' Validate a user: by password, or by the remember-me token when autologin is set.
        ' A valid user is signed in; with remember, the cookie for AutoLogin is set.
        '
        Public Function ValidateUser(ByVal usr As String, ByVal pwd As String, ByVal autologin As Boolean, Optional ByVal remember As Boolean = False) As Boolean
            Dim cmd As SqlCommand = Conn.GetCommand("SELECT [UserID], [UserLevel], [Password] FROM [dbo].[Users] WHERE [Username] = @p0")
            cmd.Parameters.AddWithValue("@p0", usr)
            Dim row As Collections.Specialized.OrderedDictionary = Nothing
            Using dr As SqlDataReader = cmd.ExecuteReader()
                If dr.Read() Then row = Conn.GetRow(dr)
            End Using
            If row Is Nothing Then Return False
            Dim sPassword As String = Convert.ToString(row("Password"))
            If If(autologin, Token(usr, sPassword), sPassword) <> pwd Then Return False
            ew_Session(EW_PROJECT_NAME & "_Status") = "login"
            ew_Session(EW_PROJECT_NAME & "_UserName") = usr
            ew_Session(EW_PROJECT_NAME & "_UserID") = row("UserID")
            ew_Session(EW_PROJECT_NAME & "_UserLevel") = row("UserLevel")
            If remember Then
                Dim cookie As New HttpCookie(EW_PROJECT_NAME)
                cookie("username") = usr
                cookie("token") = Token(usr, sPassword)
                cookie.Expires = DateTime.Today.AddDays(365)
                cookie.HttpOnly = True
                HttpContext.Current.Response.Cookies.Add(cookie)
            End If
            Return True
        End Function

        ' Sign in from the remember-me cookie
        Public Sub AutoLogin()
            Dim cookie As HttpCookie = HttpContext.Current.Request.Cookies(EW_PROJECT_NAME)
            If cookie IsNot Nothing AndAlso ew_NotEmpty(cookie("username")) Then ValidateUser(cookie("username"), cookie("token"), True)
        End Sub

        ' Last URL, to return to after signing in
        Public Property LastUrl() As String
            Get
                Return Convert.ToString(ew_Session(EW_PROJECT_NAME & "_LastUrl"))
            End Get
            Set(ByVal v As String)
                ew_Session(EW_PROJECT_NAME & "_LastUrl") = v
            End Set
        End Property

        Public Sub SaveLastUrl()
            LastUrl = HttpContext.Current.Request.RawUrl
        End Sub

        ' Load the current user's rights on a table
        Public Sub LoadCurrentUserLevel(ByVal table As String)
            m_Permission = 0
            If Not IsLoggedIn Then Exit Sub
            If CurrentUserLevel = -1 Then
                m_Permission = 15
                Exit Sub
            End If
            Dim cmd As SqlCommand = Conn.GetCommand("SELECT [Permission] FROM [dbo].[UserLevelPermissions] WHERE [UserLevelID] = @p0 AND [TableName] = @p1")
            cmd.Parameters.AddWithValue("@p0", CurrentUserLevel)
            cmd.Parameters.AddWithValue("@p1", table)
            m_Permission = ew_ConvertToInt(cmd.ExecuteScalar())
        End Sub

        Public ReadOnly Property CanAdd() As Boolean
            Get
                Return (m_Permission And 1) = 1
            End Get
        End Property

        Public ReadOnly Property CanDelete() As Boolean
            Get
                Return (m_Permission And 2) = 2
            End Get
        End Property

        Public ReadOnly Property CanList() As Boolean
            Get
                Return (m_Permission And 8) = 8
            End Get
        End Property

        ' User ID of the signed-in user
        Public UserID As Object

        Public Sub LoadUserID()
            UserID = CurrentUserID
        End Sub

        ' TablePermission Loading event
        Public Sub TablePermission_Loading()
        End Sub

        ' TablePermission Loaded event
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
