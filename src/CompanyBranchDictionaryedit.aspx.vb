Partial Public Class CompanyBranchDictionaryedit
    Inherits AspNetMaker9_Travel_System_Centralized

    ''' <summary>
    ''' Created in Page_Load and disposed in Page_Unload.
    ''' </summary>
    Public CompanyBranchDictionary_edit As cCompanyBranchDictionary_edit

    ' Work variables of the language list that the page's markup writes
    Public emptywrk As Boolean
    ''' <summary>
    ''' These are set and read by the page's markup while it writes the language options.
    ''' </summary>
    Public alwrk As ArrayList
    Public odwrk As System.Collections.Specialized.OrderedDictionary
    Public selwrk As String

    ' Page Load
    Protected Sub Page_Load(ByVal sender As Object, ByVal e As System.EventArgs)
        ' Order matters. The constructor sets up the language, table and connection, and Page_Init
        ' checks security and may redirect before Page_Main runs.
        CompanyBranchDictionary_edit = New cCompanyBranchDictionary_edit(Me)
        CurrentPage = CompanyBranchDictionary_edit
        CompanyBranchDictionary_edit.Page_Init()
        ' Buffering keeps output unsent, so Page_Terminate can still clear the response and
        ' redirect.
        Response.Buffer = True
        ew_Header(False)
        CompanyBranchDictionary_edit.Page_Main()
    End Sub

    ' Page Unload
    Protected Sub Page_Unload(ByVal sender As Object, ByVal e As System.EventArgs)
        ' The check avoids a failure when Page_Load threw before the page object was created.
        If CompanyBranchDictionary_edit IsNot Nothing Then CompanyBranchDictionary_edit.Dispose()
    End Sub

    ' 
    '  Page class: the edit form of one CompanyBranchDictionary record
    ' 
    Public Class cCompanyBranchDictionary_edit
        Inherits AspNetMakerPage
        Implements IDisposable

        Public PageHeader As String = ""
        Public PageFooter As String = ""

        ' Messages are kept in Session, so a message set before a redirect shows on the next page
        Private Property SessionMessage(ByVal name As String) As String
            Get
                ' The keys are not tied to the table, so a message set here shows on whichever
                ' page calls ShowMessage next.
                Return Convert.ToString(ew_Session("Travel_System_Centralized_" & name))
            End Get
            Set(ByVal v As String)
                ew_Session("Travel_System_Centralized_" & name) = v
            End Set
        End Property

        Private Sub AddMessage(ByVal name As String, ByVal v As String)
            ' Setting a message appends it through ew_AddMessage instead of replacing it. Clearing
            ' has to write SessionMessage directly, as ShowMessage does.
            Dim msg As String = SessionMessage(name)
            ew_AddMessage(msg, v)
            SessionMessage(name) = msg
        End Sub

        Public Property Message() As String
            Get
                Return SessionMessage("Message")
            End Get
            Set(ByVal v As String)
                AddMessage("Message", v)
            End Set
        End Property

        Public Property FailureMessage() As String
            Get
                Return SessionMessage("Failure_Message")
            End Get
            Set(ByVal v As String)
                AddMessage("Failure_Message", v)
            End Set
        End Property

        Public Property SuccessMessage() As String
            Get
                Return SessionMessage("Success_Message")
            End Get
            Set(ByVal v As String)
                AddMessage("Success_Message", v)
            End Set
        End Property

        ' Shows and clears the plain, success and failure messages, in that order
        Public Sub ShowMessage()
            ' Each row holds the Session name, the type passed to Message_Showing and the CSS
            ' class. Message_Showing may rewrite the text. Only non-empty text is written and then
            ' cleared, and it is cleared directly because the property setters would append rather
            ' than empty it.
            Dim kinds As String(,) = {{"Message", "", "ewMessage"}, {"Success_Message", "success", "ewSuccessMessage"}, {"Failure_Message", "failure", "ewErrorMessage"}}
            For i As Integer = 0 To 2
                Dim sMessage As String = SessionMessage(kinds(i, 0))
                Message_Showing(sMessage, kinds(i, 1))
                If ew_NotEmpty(sMessage) Then
                    ew_Write("<p class=""" & kinds(i, 2) & """>" & sMessage & "</p>")
                    SessionMessage(kinds(i, 0)) = ""
                End If
            Next
        End Sub

        Public Sub ShowPageHeader()
            ' The header is copied so Page_DataRendering can change what is shown without changing
            ' PageHeader. The footer works the same way.
            Dim sHeader As String = PageHeader
            Page_DataRendering(sHeader)
            If ew_NotEmpty(sHeader) Then ew_Write("<p class=""aspnetmaker"">" & sHeader & "</p>")
        End Sub

        Public Sub ShowPageFooter()
            Dim sFooter As String = PageFooter
            Page_DataRendered(sFooter)
            If ew_NotEmpty(sFooter) Then ew_Write("<p class=""aspnetmaker"">" & sFooter & "</p>")
        End Sub

        Public Shadows Property CompanyBranchDictionary() As cCompanyBranchDictionary
            Get
                ' The table object lives on the parent page, so the page and its markup share one
                ' instance.
                Return ParentPage.CompanyBranchDictionary
            End Get
            Set(ByVal v As cCompanyBranchDictionary)
                ParentPage.CompanyBranchDictionary = v
            End Set
        End Property

        Sub New(ByVal APage As AspNetMaker9_Travel_System_Centralized)
            m_ParentPage = APage
            m_Page = Me
            m_PageID = "edit"
            m_PageObjName = "CompanyBranchDictionary_edit"
            m_PageObjTypeName = "cCompanyBranchDictionary_edit"
            ' Each object is created only when missing, so ones already set on the parent page are
            ' reused.
            If Language Is Nothing Then Language = New cLanguage(Me)
            If CompanyBranchDictionary Is Nothing Then CompanyBranchDictionary = New cCompanyBranchDictionary(Me)
            m_TableName = "CompanyBranchDictionary"
            m_Table = CompanyBranchDictionary
            CurrentTable = CompanyBranchDictionary
            If Conn Is Nothing Then Conn = New cConnection
        End Sub

        ' Signed-in users with the edit right only; the others go to the sign-in page
        Sub Page_Init()
            ObjForm = New cFormObj
            Security = New cAdvancedSecurity(Me)
            ' A failed sign-in goes through Page_Terminate to "login.aspx". Response.Redirect(url)
            ' ends the response, so the permission checks below run only for signed-in users. A
            ' user without the edit right is sent to the same page.
            If Not Security.IsLoggedIn() Then Security.AutoLogin()
            If Not Security.IsLoggedIn() Then
                Security.SaveLastUrl()
                Page_Terminate("login.aspx")
            End If
            Security.TablePermission_Loading()
            Security.LoadCurrentUserLevel(TableName)
            Security.TablePermission_Loaded()
            If Not Security.CanEdit Then
                Security.SaveLastUrl()
                Page_Terminate("login.aspx")
            End If
            Security.UserID_Loading()
            Security.LoadUserID()
            Security.UserID_Loaded()
            ParentPage.Page_Loading()
            Page_Load()
        End Sub

        Overloads Sub Dispose() Implements IDisposable.Dispose
            ' An empty URL runs the unload events and closes the connection without redirecting.
            Page_Terminate("")
        End Sub

        ' Runs the unload events, closes the connection and redirects when url is given
        Sub Page_Terminate(ByVal url As String)
            Page_Unload()
            ParentPage.Page_Unloaded()
            ' Page_Redirecting takes the URL ByRef and can change or clear it before the
            ' connection and table are disposed and the redirect is made.
            Page_Redirecting(url)
            Conn.Dispose()
            CompanyBranchDictionary.Dispose()
            If ew_NotEmpty(url) Then
                HttpContext.Current.Response.Clear()
                HttpContext.Current.Response.Redirect(url)
            End If
        End Sub

        ''' <summary>
        ''' Filled by ValidateForm and shown through FailureMessage when validation fails.
        ''' </summary>
        Public gsFormError As String = ""

        '
        ' Page main: a post ("a_edit" = "U") saves the posted values, else the record of the
        ' DictionaryID query value is loaded
        '
        Sub Page_Main()
            Dim tbl As cCompanyBranchDictionary = CompanyBranchDictionary
            ' Any non-empty a_edit becomes the action, but only "U" saves. A failed validation
            ' clears the action, so neither case runs and the form is shown again with the posted
            ' values.
            If ObjForm.GetValue("a_edit") <> "" Then
                tbl.CurrentAction = ObjForm.GetValue("a_edit")
                LoadFormValues()
                If Not ValidateForm() Then
                    tbl.CurrentAction = "" ' Show the form again
                    FailureMessage = gsFormError
                End If
            Else
                ' A GET reads the key from the query string and loads that record. Without a key,
                ' NoRecord redirects.
                tbl.DictionaryID.QueryStringValue = ew_Get("DictionaryID")
                tbl.CurrentAction = "I"
            End If
            If ew_Empty(tbl.DictionaryID.CurrentValue) Then NoRecord()
            Select Case tbl.CurrentAction
                Case "I"
                    If Not LoadRow() Then NoRecord()
                Case "U"
                    ' On success the page redirects to ReturnUrl. On failure EditRow has already
                    ' set FailureMessage, and the form is rendered again with the posted values.
                    If EditRow() Then
                        SuccessMessage = Language.Phrase("UpdateSuccess")
                        Page_Terminate(tbl.ReturnUrl)
                    End If
            End Select
            tbl.RowType = EW_ROWTYPE_EDIT
            tbl.ResetAttrs()
            RenderRow()
        End Sub

        Private Sub NoRecord()
            ' "NoRecord" is added only when no other message is pending, so an earlier success or
            ' failure text is not buried.
            If ew_Empty(SuccessMessage) AndAlso ew_Empty(FailureMessage) Then FailureMessage = Language.Phrase("NoRecord")
            Page_Terminate(CompanyBranchDictionary.ReturnUrl)
        End Sub

        ' The posted values become the current values
        Sub LoadFormValues()
            With CompanyBranchDictionary
                .DictionaryID.FormValue = ObjForm.GetValue("x_DictionaryID")
                .BranchID.FormValue = ObjForm.GetValue("x_BranchID")
                .LanguageID.FormValue = ObjForm.GetValue("x_LanguageID")
                .zName.FormValue = ObjForm.GetValue("x_zName")
                .Address.FormValue = ObjForm.GetValue("x_Address")
                ' Every field of the table is copied, so a field not read above gets whatever
                ' FormValue it already holds.
                For Each fld As cField In .Fields.Values
                    fld.CurrentValue = fld.FormValue
                Next
            End With
        End Sub

        ' Required fields: LanguageID, Name, Address
        Function ValidateForm() As Boolean
            gsFormError = ""
            ' Each empty required field adds one message naming its caption, for example the
            ' "EnterRequiredField" phrase, " - ", and then the Address caption.
            For Each fld As cField In New cField() {CompanyBranchDictionary.LanguageID, CompanyBranchDictionary.zName, CompanyBranchDictionary.Address}
                If ew_Empty(fld.FormValue) Then ew_AddMessage(gsFormError, Language.Phrase("EnterRequiredField") & " - " & fld.FldCaption)
            Next
            Dim sFormCustomError As String = ""
            ' AndAlso means Form_CustomValidate runs only when no required field is missing. Any
            ' custom error text is then appended to gsFormError.
            ValidateForm = gsFormError = "" AndAlso Form_CustomValidate(sFormCustomError)
            ew_AddMessage(gsFormError, sFormCustomError)
        End Function

        ' Load row based on key values
        Function LoadRow() As Boolean
            ' Reading KeyFilter also sets the key parameter from DictionaryID.CurrentValue.
            ' Row_Selecting may change the filter before it becomes CurrentFilter, which SQL then
            ' reads.
            Dim sFilter As String = CompanyBranchDictionary.KeyFilter
            CompanyBranchDictionary.Row_Selecting(sFilter)
            CompanyBranchDictionary.CurrentFilter = sFilter
            Try
                Dim dr As SqlClient.SqlDataReader = Conn.GetTempDataReader(CompanyBranchDictionary.SQL)
                ' Returning inside Try still runs Finally, so the reader is closed on every path.
                ' Any exception also yields False, and Page_Main treats that as no record.
                If Not dr.Read() Then Return False
                Dim row As System.Collections.Specialized.OrderedDictionary = Conn.GetRow(dr)
                CompanyBranchDictionary.Row_Selected(row)
                With CompanyBranchDictionary
                    ' Each DbValue setter also sets CurrentValue. The column "Name" goes to zName.
                    .DictionaryID.DbValue = row("DictionaryID")
                    .BranchID.DbValue = row("BranchID")
                    .LanguageID.DbValue = row("LanguageID")
                    .zName.DbValue = row("Name")
                    .Address.DbValue = row("Address")
                End With
                Return True
            Catch
                Return False
            Finally
                Conn.CloseTempDataReader()
            End Try
        End Function

        ' Saves the current values with a parameterised UPDATE of the keyed row
        Function EditRow() As Boolean
            ' This sets @key_DictionaryID from the posted x_DictionaryID, which LoadFormValues
            ' made the current value. It has to be read before Execute.
            Dim sFilter As String = CompanyBranchDictionary.KeyFilter
            With CompanyBranchDictionary
                ' An empty BranchID is passed as Nothing instead of the posted empty value. The
                ' other fields are passed as posted.
                Conn.Params("@BranchID") = If(ew_Empty(.BranchID.CurrentValue), Nothing, .BranchID.CurrentValue)
                Conn.Params("@LanguageID") = .LanguageID.CurrentValue
                Conn.Params("@Name") = .zName.CurrentValue
                Conn.Params("@Address") = .Address.CurrentValue
            End With
            Try
                ' Zero rows updated means the key matched nothing, so the "NoRecord" phrase is
                ' shown. An exception shows its message instead. Either way the method returns
                ' False.
                If Conn.Execute("UPDATE [dbo].[CompanyBranchDictionary] SET [BranchID] = @BranchID, [LanguageID] = @LanguageID, [Name] = @Name, [Address] = @Address WHERE " & sFilter) > 0 Then Return True
                FailureMessage = Language.Phrase("NoRecord")
            Catch e As Exception
                FailureMessage = e.Message
            End Try
            Return False
        End Function

        ' The edit values of the form
        Sub RenderRow()
            With CompanyBranchDictionary
                .Row_Rendering()
                ' Edit values are HTML-encoded for the form's inputs. LanguageID gets the option
                ' list instead, and BranchID gets no edit value here.
                .DictionaryID.EditValue = ew_HtmlEncode(.DictionaryID.CurrentValue)
                .LanguageID.EditValue = .LanguageList()
                .zName.EditValue = ew_HtmlEncode(.zName.CurrentValue)
                .Address.EditValue = ew_HtmlEncode(.Address.CurrentValue)
                .Row_Rendered()
            End With
        End Sub

        ' Page Load event
        Sub Page_Load()
        End Sub

        ' Page Unload event
        Sub Page_Unload()
        End Sub

        ' Page Redirecting event
        Sub Page_Redirecting(ByRef url As String)
        End Sub

        ' Message Showing event; type = ""|"success"|"failure"
        Sub Message_Showing(ByRef msg As String, ByVal type As String)
        End Sub

        ' Page Data Rendering event
        Sub Page_DataRendering(ByRef header As String)
        End Sub

        ' Page Data Rendered event
        Sub Page_DataRendered(ByRef footer As String)
        End Sub

        ' Form Custom Validate event
        Function Form_CustomValidate(ByRef CustomError As String) As Boolean
            ' Always True here, so only the required-field check can fail the form. Put extra
            ' rules in this method.
            Return True
        End Function
    End Class
End Class
