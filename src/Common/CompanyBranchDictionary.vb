Partial Public Class AspNetMaker9_Travel_System_Centralized

    Public CompanyBranchDictionary As cCompanyBranchDictionary

    ' Table CompanyBranchDictionary (a branch's name and address per language)
    Public Class cCompanyBranchDictionary
        Inherits cTable

        Public DictionaryID, BranchID, LanguageID, zName, Address As cField

        Public Sub New(ByVal page As AspNetMakerPage)
            MyBase.New("CompanyBranchDictionary", "CompanyBranchDictionary", "DictionaryID")
            DictionaryID = New cField(Me, "DictionaryID", "DictionaryID")
            BranchID = New cField(Me, "BranchID", "BranchID")
            LanguageID = New cField(Me, "LanguageID", "LanguageID")
            zName = New cField(Me, "zName", "Name")
            Address = New cField(Me, "Address", "Address")
        End Sub

        ' The languages as select options, after an empty "please select" one: index 0 the
        ' LanguageID, index 1 the name as HTML
        Public Function LanguageList() As ArrayList
            Dim list As ArrayList = LookupList("SELECT [LanguageID], [LanguageName] FROM [dbo].[Language] ORDER BY [LanguageName] Asc")
            list.Insert(0, LookupOption("", Language.Phrase("PleaseSelect")))
            Return list
        End Function
    End Class
End Class
