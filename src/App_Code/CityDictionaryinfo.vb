'
' Table class for CityDictionary
'
Partial Public Class AspNetMaker9_Travel_System_Centralized

    ''' <summary>
    ''' This request's instance of the `CityDictionary` table. It is `Nothing` until assigned.
    ''' </summary>
    Public CityDictionary As cCityDictionary

    ''' <summary>
    ''' Describes `[dbo].[CityDictionary]`. `DictionaryID` is added first, so it becomes `KeyField`
    ''' and drives `KeyFilter`, `GetKeyFilter` and `Delete`.
    ''' </summary>
    Public Class cCityDictionary
        Inherits cTable
        Public DictionaryID As cField
        Public CityID As cField
        Public LanguageID As cField
        Public zName As cField
        Public Summary As cField
        Public Details As cField
        Public UserID_Add As cField
        Public Date_Add As cField
        Public UserID_Edit As cField
        Public Date_Edit As cField

        Public Sub New(ByVal APage As AspNetMakerPage)
            MyBase.New("CityDictionary", "[dbo].[CityDictionary]")
            DictionaryID = AddField("DictionaryID")
            CityID = AddField("CityID")
            LanguageID = AddField("LanguageID")
            ' The variable is `zName` but the column is `Name`. So `Fields("zName")` yields the
            ' `FldExpression` `[Name]`, and `Delete` reads `row("Name")`-style keys by column
            ' name.
            zName = AddField("zName", "Name")
            Summary = AddField("Summary")
            Details = AddField("Details")
            UserID_Add = AddField("UserID_Add")
            Date_Add = AddField("Date_Add")
            UserID_Edit = AddField("UserID_Edit")
            Date_Edit = AddField("Date_Edit")
        End Sub
    End Class
End Class
