'
' Table class for Users
'
Partial Public Class AspNetMaker9_Travel_System_Centralized

    Public Users As cUsers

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
    End Class
End Class
