' The grid of the dictionary rows of one CompanyTerms (CodeFile of CompanyTermsDictionarygrid.aspx),
' run by Server.Execute inside the terms edit form: its inputs are posted with that form
Partial Class CompanyTermsDictionarygrid
    Inherits AspNetMaker9_Travel_System_Centralized

    Public CompanyTermsDictionary_grid As cCompanyTermsDictionary_grid

    ' Page Load
    Protected Sub Page_Load(ByVal sender As Object, ByVal e As System.EventArgs)
        CompanyTermsDictionary_grid = New cCompanyTermsDictionary_grid(Me)
        CompanyTermsDictionary_grid.Page_Init()
        CompanyTermsDictionary_grid.Page_Main()
    End Sub

    ' Page Unload
    Protected Sub Page_Unload(ByVal sender As Object, ByVal e As System.EventArgs)
        If CompanyTermsDictionary_grid IsNot Nothing Then CompanyTermsDictionary_grid.Dispose()
    End Sub

    ' 
    '  Page class
    ' 
    Class cCompanyTermsDictionary_grid
        Inherits AspNetMakerPage
        Implements IDisposable

        Public RowCnt As Integer
        Public KeyCount As Integer ' Rows posted, when the master's save was cancelled
        Public Recordset As SqlClient.SqlDataReader
        Private m_OwnConn As Boolean ' The connection is this page's, not the master page's

        ' Table object
        Public Shadows Property CompanyTermsDictionary() As cCompanyTermsDictionary
            Get
                Return ParentPage.CompanyTermsDictionary
            End Get
            Set(ByVal Value As cCompanyTermsDictionary)
                ParentPage.CompanyTermsDictionary = Value
            End Set
        End Property

        ' Page class constructor
        Public Sub New(ByVal APage As AspNetMaker9_Travel_System_Centralized)
            m_ParentPage = APage
            m_Page = Me
            m_PageID = "grid" ' Page ID
            m_PageObjName = "CompanyTermsDictionary_grid" ' Page object name
            m_PageObjTypeName = "cCompanyTermsDictionary_grid"
            If Language Is Nothing Then Language = New cLanguage(Me)
            If CompanyTermsDictionary Is Nothing Then CompanyTermsDictionary = New cCompanyTermsDictionary(Me)
            m_TableName = "CompanyTermsDictionary" ' Table name
            m_Table = CompanyTermsDictionary
            If Conn Is Nothing Then
                Conn = New cConnection
                m_OwnConn = True
            End If
        End Sub

        ' Only users who may edit the terms; the others go to the sign-in page
        Public Sub Page_Init()
            If Security Is Nothing Then Security = New cAdvancedSecurity(Me)
            If Not Security.IsLoggedIn() Then Security.AutoLogin()
            If (Security.TablePermission("CompanyTerms") And cAdvancedSecurity.AllowEditBit) = 0 Then
                Security.SaveLastUrl()
                Page_Terminate("login.aspx")
            End If
        End Sub

        Public Overloads Sub Dispose() Implements System.IDisposable.Dispose
            Page_Terminate("")
        End Sub

        ' Closes the reader (and the connection when it is this page's); redirects when url is given
        Public Sub Page_Terminate(ByVal url As String)
            If Recordset IsNot Nothing Then Recordset.Close()
            Recordset = Nothing
            If m_OwnConn Then Conn.Dispose()
            CompanyTermsDictionary.Dispose()
            If ew_NotEmpty(url) Then
                HttpContext.Current.Response.Clear()
                HttpContext.Current.Response.Redirect(url)
            End If
        End Sub

        ' The rows of the CompanyTermsID of the query string; the posted rows again when the
        ' master's save was cancelled (mastereventcancelled=1)
        Sub Page_Main()
            If ew_Get("mastereventcancelled") = "1" Then
                KeyCount = ew_ConvertToInt(ew_Post("key_count"))
            Else
                Conn.Params("@master_CompanyTermsID") = ew_Get("CompanyTermsID")
                CompanyTermsDictionary.CurrentFilter = "[CompanyTermsID] = @master_CompanyTermsID"
                CompanyTermsDictionary.SqlOrderBy = "[LanguageID]"
                Recordset = Conn.GetDataReader(CompanyTermsDictionary.SQL)
            End If
        End Sub

        ' Moves to the next row and loads its values; False after the last one
        Function NextRow() As Boolean
            With CompanyTermsDictionary
                If Recordset Is Nothing Then
                    If RowCnt >= KeyCount Then Return False
                    RowCnt += 1
                    Dim sPrefix As String = "x" & RowCnt & "_"
                    .CompanyTermsDictionaryID.CurrentValue = ew_Post(sPrefix & "CompanyTermsDictionaryID")
                    .LanguageID.CurrentValue = ew_Post(sPrefix & "LanguageID")
                    .Terms.CurrentValue = ew_Post(sPrefix & "Terms")
                    Return True
                End If
                If Not Recordset.Read() Then
                    Recordset.Close()
                    Recordset = Nothing
                    Return False
                End If
                RowCnt += 1
                Dim row As System.Collections.Specialized.OrderedDictionary = Conn.GetRow(Recordset)
                .Row_Selected(row)
                .CompanyTermsDictionaryID.DbValue = row("CompanyTermsDictionaryID")
                .CompanyTermsID.DbValue = row("CompanyTermsID")
                .LanguageID.DbValue = row("LanguageID")
                .Terms.DbValue = row("Terms")
                Return True
            End With
        End Function

        ' The language as its name, the terms as the text of their input
        Sub RenderRow()
            With CompanyTermsDictionary
                .Row_Rendering()
                .LanguageID.ViewValue = .LanguageName(.LanguageID.CurrentValue)
                .Terms.EditValue = ew_HtmlEncode(.Terms.CurrentValue)
                .Row_Rendered()
            End With
        End Sub
    End Class
End Class
