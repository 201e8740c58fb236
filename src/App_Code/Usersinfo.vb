'
' Table class for Users
'
Partial Public Class AspNetMaker9_Travel_System_Centralized

    ''' <summary>
    ''' This request's instance of the `Users` table. It is `Nothing` until assigned.
    ''' </summary>
    Public Users As cUsers

    ''' <summary>
    ''' Describes `[dbo].[Users]`. `UserID` is added first and so is the key field; for example,
    ''' `KeyFilter` gives `[UserID] = 5`.
    ''' </summary>
    Public Class cUsers
        Inherits cTable
        Public UserID As cField
        Public FullName As cField
        Public JobTitle As cField
        Public Mobile As cField
        Public Username As cField
        Public Password As cField
        Public UserLevel As cField
        Public AgentID As cField
        Public CompanyID As cField
        Public UserTypeID As cField

        Public Sub New(ByVal APage As AspNetMakerPage)
            MyBase.New("Users", "[dbo].[Users]")
            UserID = AddField("UserID")
            FullName = AddField("FullName")
            JobTitle = AddField("JobTitle")
            Mobile = AddField("Mobile")
            Username = AddField("Username")
            Password = AddField("Password")
            UserLevel = AddField("UserLevel")
            AgentID = AddField("AgentID")
            CompanyID = AddField("CompanyID")
            UserTypeID = AddField("UserTypeID")
        End Sub

        ' Start record number of the list, kept in session
        Public Property StartRecordNumber() As Integer
            Get
                ' The session key is `Travel_System_Centralized_Users_start`. A missing or
                ' non-numeric value reads as 0 through `ew_ConvertToInt`.
                Return ew_ConvertToInt(ew_Session(EW_PROJECT_NAME & "_" & TableVar & "_start"))
            End Get
            Set(ByVal v As Integer)
                ' Stored as an Integer, so it reads back unchanged across the user's requests.
                ew_Session(EW_PROJECT_NAME & "_" & TableVar & "_start") = v
            End Set
        End Property

        ' Records per page of the list, kept in session (0 if not set)
        Public Property RecordsPerPage() As Integer
            Get
                ' The session key is `Travel_System_Centralized_Users_RecPerPage`, so each table
                ' keeps its own page size.
                Return ew_ConvertToInt(ew_Session(EW_PROJECT_NAME & "_" & TableVar & "_RecPerPage"))
            End Get
            Set(ByVal v As Integer)
                ew_Session(EW_PROJECT_NAME & "_" & TableVar & "_RecPerPage") = v
            End Set
        End Property
    End Class
End Class
