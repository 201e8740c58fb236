'
' Table class for CompanyBranchContactDictionary
'
Partial Public Class AspNetMaker9_Travel_System_Centralized

    ''' <summary>
    ''' This request's instance of the `CompanyBranchContactDictionary` table. It is `Nothing` until
    ''' assigned.
    ''' </summary>
    Public CompanyBranchContactDictionary As cCompanyBranchContactDictionary

    ''' <summary>
    ''' Describes `[dbo].[CompanyBranchContactDictionary]`. `DictionaryID` is added first and so is
    ''' the key field.
    ''' </summary>
    Public Class cCompanyBranchContactDictionary
        Inherits cTable
        Public DictionaryID As cField
        Public ContactID As cField
        Public LanguageID As cField
        Public Title As cField
        Public Details As cField
        Public Sort As cField
        Public Show As cField
        Public UserID_Add As cField
        Public Date_Add As cField
        Public UserID_Edit As cField
        Public Date_Edit As cField

        Public Sub New(ByVal APage As AspNetMakerPage)
            MyBase.New("CompanyBranchContactDictionary", "[dbo].[CompanyBranchContactDictionary]")
            DictionaryID = AddField("DictionaryID")
            ContactID = AddField("ContactID")
            LanguageID = AddField("LanguageID")
            Title = AddField("Title")
            Details = AddField("Details")
            ' `Sort` here is a column, unrelated to `cField.Sort`. That column's own list sort
            ' order is stored under
            ' `Travel_System_Centralized_CompanyBranchContactDictionary_Sort_Sort`.
            Sort = AddField("Sort")
            Show = AddField("Show")
            UserID_Add = AddField("UserID_Add")
            Date_Add = AddField("Date_Add")
            UserID_Edit = AddField("UserID_Edit")
            Date_Edit = AddField("Date_Edit")
        End Sub
    End Class
End Class
