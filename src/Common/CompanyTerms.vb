Partial Public Class AspNetMaker9_Travel_System_Centralized

    Public CompanyTerms As cCompanyTerms
    Public CompanyTermsDictionary As cCompanyTermsDictionary

    ' Table CompanyTerms (a company's terms, for the applications listed in ApplicationIDs)
    Public Class cCompanyTerms
        Inherits cTable

        Public CompanyTermsID, CompanyID, Name_Unused, ApplicationIDs As cField

        Public Sub New(ByVal page As AspNetMakerPage)
            MyBase.New("CompanyTerms", "CompanyTerms", "CompanyTermsID")
            CompanyTermsID = New cField(Me, "CompanyTermsID", "CompanyTermsID")
            CompanyID = New cField(Me, "CompanyID", "CompanyID")
            Name_Unused = New cField(Me, "Name_Unused", "Name_Unused")
            ApplicationIDs = New cField(Me, "ApplicationIDs", "ApplicationIDs")
        End Sub

        ' The companies as select options after an empty one: index 0 the CompanyID, index 1 the
        ' name as HTML
        Public Function CompanyList() As ArrayList
            Dim list As ArrayList = LookupList("SELECT [CompanyID], [Name_Unused] FROM [dbo].[Company] ORDER BY [Name_Unused] Asc")
            list.Insert(0, LookupOption("", Language.Phrase("PleaseSelect")))
            Return list
        End Function

        ' The applications as check box options: index 0 the ApplicationID, index 1 the name
        Public Function ApplicationList() As ArrayList
            Return LookupList("SELECT [ApplicationID], [ApplicationName] FROM [dbo].[Application] ORDER BY [ApplicationName] Asc")
        End Function

        ' The name of the company with this ID; the ID itself when there is none
        Public Function CompanyName(ByVal id As Object) As Object
            If ew_Empty(id) Then Return System.DBNull.Value
            Conn.Params("@lookup_CompanyID") = id
            Try
                Dim dr As System.Data.SqlClient.SqlDataReader = Conn.GetTempDataReader("SELECT [Name_Unused] FROM [dbo].[Company] WHERE [CompanyID] = @lookup_CompanyID")
                Return If(dr.Read(), dr("Name_Unused"), id)
            Finally
                Conn.CloseTempDataReader()
            End Try
        End Function
    End Class

    ' Table CompanyTermsDictionary (the text of one CompanyTerms in one language), the detail
    ' table of CompanyTerms
    Public Class cCompanyTermsDictionary
        Inherits cTable

        Public CompanyTermsDictionaryID, CompanyTermsID, LanguageID, Terms As cField
        Public DetailEdit As Boolean = True ' Edited in a grid on the terms edit page
        Public DetailAdd As Boolean = True ' Added with the terms

        Public Sub New(ByVal page As AspNetMakerPage)
            MyBase.New("CompanyTermsDictionary", "CompanyTermsDictionary", "CompanyTermsDictionaryID")
            CompanyTermsDictionaryID = New cField(Me, "CompanyTermsDictionaryID", "CompanyTermsDictionaryID")
            CompanyTermsID = New cField(Me, "CompanyTermsID", "CompanyTermsID")
            LanguageID = New cField(Me, "LanguageID", "LanguageID")
            Terms = New cField(Me, "Terms", "Terms")
        End Sub

        ' The query string of the grid page before the master key
        Public ReadOnly Property DetailParms() As String
            Get
                Return "showmaster=CompanyTerms"
            End Get
        End Property

        ' The name of the language with this ID; the ID itself when there is none
        Public Function LanguageName(ByVal id As Object) As Object
            If ew_Empty(id) Then Return System.DBNull.Value
            Conn.Params("@lookup_LanguageID") = id
            Try
                Dim dr As System.Data.SqlClient.SqlDataReader = Conn.GetTempDataReader("SELECT [LanguageName] FROM [dbo].[Language] WHERE [LanguageID] = @lookup_LanguageID")
                Return If(dr.Read(), dr("LanguageName"), id)
            Finally
                Conn.CloseTempDataReader()
            End Try
        End Function
    End Class

    ' The cells of an item list laid out repeatcnt to a row, item cnt of 0 .. totcnt:
    ' rendertype 1 opens the item's cell (and the table and row before it), 2 closes it (and the
    ' row and table after it)
    Public Shared Function ew_RepeatColumnTable(ByVal totcnt As Integer, ByVal cnt As Integer, ByVal repeatcnt As Integer, ByVal rendertype As Integer) As String
        Dim s As String = ""
        If rendertype = 1 Then
            If cnt = 0 Then s = "<table class=""ewItemTable"">"
            If cnt Mod repeatcnt = 0 Then s &= "<tr>"
            Return s & "<td>"
        End If
        s = "</td>"
        If cnt Mod repeatcnt = repeatcnt - 1 OrElse cnt = totcnt Then s &= "</tr>"
        If cnt = totcnt Then s &= "</table>"
        Return s
    End Function
End Class
