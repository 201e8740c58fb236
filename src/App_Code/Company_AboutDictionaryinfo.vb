'
' Table class for Company_AboutDictionary
'
Partial Public Class AspNetMaker9_Travel_System_Centralized

    ''' <summary>
    ''' This request's instance of the `Company_AboutDictionary` table. It is `Nothing` until
    ''' assigned.
    ''' </summary>
    Public Company_AboutDictionary As cCompany_AboutDictionary

    ''' <summary>
    ''' Describes `[dbo].[Company_AboutDictionary]`. `DictionaryID` is added first and so is the
    ''' key. Each variable equals its column name, so `Title` maps to `[Title]`.
    ''' </summary>
    Public Class cCompany_AboutDictionary
        Inherits cTable
        Public DictionaryID As cField
        Public AboutID As cField
        Public LanguageID As cField
        Public Title As cField
        Public Description As cField

        Public Sub New(ByVal APage As AspNetMakerPage)
            MyBase.New("Company_AboutDictionary", "[dbo].[Company_AboutDictionary]")
            DictionaryID = AddField("DictionaryID")
            AboutID = AddField("AboutID")
            LanguageID = AddField("LanguageID")
            Title = AddField("Title")
            Description = AddField("Description")
        End Sub
    End Class
End Class
