Partial Public Class CompanyTermsedit
    Inherits AspNetMaker9_Travel_System_Centralized

    Public CompanyTerms_edit As cCompanyTerms_edit

    ' Work variables of the company list and the application check boxes that the page writes
    Public emptywrk As Boolean
    Public alwrk As ArrayList
    Public odwrk As System.Collections.Specialized.OrderedDictionary
    Public selwrk As String
    Public armultiwrk() As String

    ' Page Load
    Protected Sub Page_Load(ByVal sender As Object, ByVal e As System.EventArgs)
        CompanyTerms_edit = New cCompanyTerms_edit(Me)
        CurrentPage = CompanyTerms_edit
        ' Page_Init runs before the response is buffered and before Page_Main; a visitor who is
        ' not signed in or lacks the edit right is redirected from inside Page_Init, and the
        ' redirect ends the response, so Page_Main never runs for that request.
        CompanyTerms_edit.Page_Init()
        Response.Buffer = True
        ew_Header(False)
        CompanyTerms_edit.Page_Main()
    End Sub

    ' Page Unload
    Protected Sub Page_Unload(ByVal sender As Object, ByVal e As System.EventArgs)
        ' The guard covers a request in which Page_Load never created the page object.
        If CompanyTerms_edit IsNot Nothing Then CompanyTerms_edit.Dispose()
    End Sub

    ' 
    '  Page class: the edit form of one CompanyTerms record and, with
    '  showdetail=CompanyTermsDictionary, the grid of its dictionary rows
    ' 
    Public Class cCompanyTerms_edit
        Inherits AspNetMakerPage
        Implements IDisposable

        Public PageHeader As String = ""
        Public PageFooter As String = ""
        Public gsFormError As String = ""

        ' Messages are kept in Session, so a message set before a redirect shows on the next page
        Private Property SessionMessage(ByVal name As String) As String
            Get
                ' A missing Session entry comes back as Nothing, which Convert.ToString turns into
                ' an empty string; the name "Failure_Message" reads the key
                ' Travel_System_Centralized_Failure_Message.
                Return Convert.ToString(ew_Session("Travel_System_Centralized_" & name))
            End Get
            Set(ByVal v As String)
                ew_Session("Travel_System_Centralized_" & name) = v
            End Set
        End Property

        ''' <summary>
        ''' Reads the stored text, lets ew_AddMessage combine v into it and writes the result back,
        ''' so the three setters below add to a pending message instead of replacing it.
        ''' </summary>
        Private Sub AddMessage(ByVal name As String, ByVal v As String)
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
            ' class; for i = 1 that is Success_Message, "success" and ewSuccessMessage.
            Dim kinds As String(,) = {{"Message", "", "ewMessage"}, {"Success_Message", "success", "ewSuccessMessage"}, {"Failure_Message", "failure", "ewErrorMessage"}}
            For i As Integer = 0 To 2
                Dim sMessage As String = SessionMessage(kinds(i, 0))
                ' Message_Showing takes the text ByRef, so it can change or blank it before the
                ' empty check below.
                Message_Showing(sMessage, kinds(i, 1))
                If ew_NotEmpty(sMessage) Then
                    ew_Write("<p class=""" & kinds(i, 2) & """>" & sMessage & "</p>")
                    ' Clearing only after writing shows each message once, even one set on an
                    ' earlier request just before a redirect.
                    SessionMessage(kinds(i, 0)) = ""
                End If
            Next
        End Sub

        Public Sub ShowPageHeader()
            Dim sHeader As String = PageHeader
            ' Page_DataRendering gets a copy ByRef, so it can change what is written without
            ' altering PageHeader itself; the footer below works the same way.
            Page_DataRendering(sHeader)
            If ew_NotEmpty(sHeader) Then ew_Write("<p class=""aspnetmaker"">" & sHeader & "</p>")
        End Sub

        Public Sub ShowPageFooter()
            Dim sFooter As String = PageFooter
            Page_DataRendered(sFooter)
            If ew_NotEmpty(sFooter) Then ew_Write("<p class=""aspnetmaker"">" & sFooter & "</p>")
        End Sub

        Public Shadows Property CompanyTerms() As cCompanyTerms
            Get
                ' Stored on ParentPage, so the hosting page and this page object share one table
                ' object.
                Return ParentPage.CompanyTerms
            End Get
            Set(ByVal v As cCompanyTerms)
                ParentPage.CompanyTerms = v
            End Set
        End Property

        Public Shadows Property CompanyTermsDictionary() As cCompanyTermsDictionary
            Get
                Return ParentPage.CompanyTermsDictionary
            End Get
            Set(ByVal v As cCompanyTermsDictionary)
                ParentPage.CompanyTermsDictionary = v
            End Set
        End Property

        Sub New(ByVal APage As AspNetMaker9_Travel_System_Centralized)
            m_ParentPage = APage
            m_Page = Me
            m_PageID = "edit"
            m_PageObjName = "CompanyTerms_edit"
            m_PageObjTypeName = "cCompanyTerms_edit"
            ' Each shared object is created only when absent, so one already held by the parent
            ' page is reused.
            If Language Is Nothing Then Language = New cLanguage(Me)
            If CompanyTerms Is Nothing Then CompanyTerms = New cCompanyTerms(Me)
            If CompanyTermsDictionary Is Nothing Then CompanyTermsDictionary = New cCompanyTermsDictionary(Me)
            m_TableName = "CompanyTerms"
            m_Table = CompanyTerms
            CurrentTable = CompanyTerms
            If Conn Is Nothing Then Conn = New cConnection
        End Sub

        ' Signed-in users with the edit right only; the others go to the sign-in page
        Sub Page_Init()
            ObjForm = New cFormObj
            Security = New cAdvancedSecurity(Me)
            ' AutoLogin is tried once; the second check catches a visitor it could not sign in.
            If Not Security.IsLoggedIn() Then Security.AutoLogin()
            If Not Security.IsLoggedIn() Then
                ' SaveLastUrl records this URL before the redirect to the sign-in page, and the
                ' redirect ends the response, so none of the later steps run.
                Security.SaveLastUrl()
                Page_Terminate("login.aspx")
            End If
            Security.TablePermission_Loading()
            Security.LoadCurrentUserLevel(TableName)
            Security.TablePermission_Loaded()
            ' CanEdit is read only after LoadCurrentUserLevel has loaded the rights for this
            ' table.
            If Not Security.CanEdit Then
                Security.SaveLastUrl()
                Page_Terminate("login.aspx")
            End If
            Security.UserID_Loading()
            Security.LoadUserID()
            Security.UserID_Loaded()
            ' Page_Loading and then Page_Load run last, so they are reached only by a signed-in
            ' user with the edit right.
            ParentPage.Page_Loading()
            Page_Load()
        End Sub

        Overloads Sub Dispose() Implements IDisposable.Dispose
            ' An empty URL runs the unload steps and releases the connection and both tables
            ' without redirecting.
            Page_Terminate("")
        End Sub

        ' Runs the unload events, closes the connection and redirects when url is given
        Sub Page_Terminate(ByVal url As String)
            ' Unload events run first, then Page_Redirecting, which takes url ByRef and may change
            ' or clear the target, then the connection and both tables are disposed before any
            ' redirect.
            Page_Unload()
            ParentPage.Page_Unloaded()
            Page_Redirecting(url)
            Conn.Dispose()
            CompanyTerms.Dispose()
            CompanyTermsDictionary.Dispose()
            ' The check sees the URL as left by Page_Redirecting, so a handler that empties it
            ' stops the redirect.
            If ew_NotEmpty(url) Then
                ' With buffering on, clearing the response drops any output written so far, so
                ' only the redirect goes out.
                HttpContext.Current.Response.Clear()
                HttpContext.Current.Response.Redirect(url)
            End If
        End Sub

        '
        ' Page main: a post ("a_edit" = "U") saves the posted values, else the record of the
        ' CompanyTermsID query value is loaded
        '
        Sub Page_Main()
            Dim tbl As cCompanyTerms = CompanyTerms
            ' Any non-empty a_edit counts as a post; its value becomes CurrentAction, and only "U"
            ' reaches the save below.
            If ObjForm.GetValue("a_edit") <> "" Then
                tbl.CurrentAction = ObjForm.GetValue("a_edit")
                LoadFormValues()
                ' A failed check clears the action so neither Select case runs; the posted values
                ' stay in the fields and the form is rendered again with gsFormError as the
                ' failure message.
                If Not ValidateForm() Then
                    tbl.CurrentAction = "" ' Show the form again
                    tbl.EventCancelled = True
                    FailureMessage = gsFormError
                End If
            Else
                ' On a plain request the key comes from the query string and action "I" loads the
                ' stored row.
                tbl.CompanyTermsID.QueryStringValue = ew_Get("CompanyTermsID")
                tbl.CurrentAction = "I"
            End If
            ' Checked on both paths: an empty key, posted or queried, leaves through NoRecord
            ' before any load or save.
            If ew_Empty(tbl.CompanyTermsID.CurrentValue) Then NoRecord()
            ' Must run before the save, because EditRow writes grid rows only when
            ' CurrentDetailTable was set here.
            SetUpDetailParms()
            Select Case tbl.CurrentAction
                Case "I"
                    ' A key that matches no row also leaves through NoRecord.
                    If Not LoadRow() Then NoRecord()
                Case "U"
                    ' The success message is put in Session before Page_Terminate redirects to
                    ' ReturnUrl, so the next page shows it.
                    If EditRow() Then
                        SuccessMessage = Language.Phrase("UpdateSuccess")
                        Page_Terminate(tbl.ReturnUrl)
                    End If
                    ' Reached after a failed save; EditRow has already set the failure message,
                    ' and the form is rendered again with the posted values.
                    tbl.EventCancelled = True
            End Select
            ' Row type, reset attributes and RenderRow run on every path that stays on this page,
            ' with the loaded or posted values.
            tbl.RowType = EW_ROWTYPE_EDIT
            tbl.ResetAttrs()
            RenderRow()
        End Sub

        Private Sub NoRecord()
            ' The NoRecord phrase is added only when no other message is pending, so an earlier
            ' success or failure message is not joined by a second one.
            If ew_Empty(SuccessMessage) AndAlso ew_Empty(FailureMessage) Then FailureMessage = Language.Phrase("NoRecord")
            Page_Terminate(CompanyTerms.ReturnUrl)
        End Sub

        ' showdetail=CompanyTermsDictionary shows (and saves) the dictionary grid of these terms
        Sub SetUpDetailParms()
            ' Both the query value and the dictionary table's DetailEdit setting are needed;
            ' otherwise CurrentDetailTable is not set here and EditRow skips the grid.
            If ew_Get("showdetail") = "CompanyTermsDictionary" AndAlso CompanyTermsDictionary.DetailEdit Then
                CompanyTerms.CurrentDetailTable = "CompanyTermsDictionary"
            End If
        End Sub

        ' The posted values become the current values; the checked applications come as "1,3"
        Sub LoadFormValues()
            With CompanyTerms
                ' Posted names carry an x_ prefix: the field CompanyID is read from x_CompanyID.
                .CompanyTermsID.FormValue = ObjForm.GetValue("x_CompanyTermsID")
                .CompanyID.FormValue = ObjForm.GetValue("x_CompanyID")
                .Name_Unused.FormValue = ObjForm.GetValue("x_Name_Unused")
                .ApplicationIDs.FormValue = ObjForm.GetValue("x_ApplicationIDs")
                ' Every field in Fields takes its FormValue as CurrentValue, so EditRow and
                ' RenderRow work on the posted values.
                For Each fld As cField In .Fields.Values
                    fld.CurrentValue = fld.FormValue
                Next
            End With
        End Sub

        ' Required fields: CompanyID, Name_Unused, ApplicationIDs
        Function ValidateForm() As Boolean
            gsFormError = ""
            ' Each empty required field adds one line; for an empty CompanyID the line is the
            ' EnterRequiredField phrase, a dash and that field's caption.
            For Each fld As cField In New cField() {CompanyTerms.CompanyID, CompanyTerms.Name_Unused, CompanyTerms.ApplicationIDs}
                If ew_Empty(fld.FormValue) Then ew_AddMessage(gsFormError, Language.Phrase("EnterRequiredField") & " - " & fld.FldCaption)
            Next
            Dim sFormCustomError As String = ""
            ' The first = assigns the result and the second compares; AndAlso calls
            ' Form_CustomValidate only when all required fields passed, so with a missing field
            ' the custom check is skipped.
            ValidateForm = gsFormError = "" AndAlso Form_CustomValidate(sFormCustomError)
            ' Any custom error text joins gsFormError, which Page_Main turns into the failure
            ' message.
            ew_AddMessage(gsFormError, sFormCustomError)
        End Function

        ' Load row based on key values
        Function LoadRow() As Boolean
            ' Row_Selecting can change the key filter before it becomes CurrentFilter, which is
            ' set before CompanyTerms.SQL is read.
            Dim sFilter As String = CompanyTerms.KeyFilter
            CompanyTerms.Row_Selecting(sFilter)
            CompanyTerms.CurrentFilter = sFilter
            Try
                Dim dr As SqlClient.SqlDataReader = Conn.GetTempDataReader(CompanyTerms.SQL)
                ' No matching row returns False; the Finally block still closes the temporary
                ' reader.
                If Not dr.Read() Then Return False
                Dim row As System.Collections.Specialized.OrderedDictionary = Conn.GetRow(dr)
                CompanyTerms.Row_Selected(row)
                With CompanyTerms
                    .CompanyTermsID.DbValue = row("CompanyTermsID")
                    .CompanyID.DbValue = row("CompanyID")
                    .Name_Unused.DbValue = row("Name_Unused")
                    .ApplicationIDs.DbValue = row("ApplicationIDs")
                End With
                Return True
            Catch
                Return False
            Finally
                Conn.CloseTempDataReader()
            End Try
        End Function

        Private Function Command(ByVal sql As String, ByVal tx As SqlClient.SqlTransaction, ByVal ParamArray nameValues() As Object) As SqlClient.SqlCommand
            Dim cmd As New SqlClient.SqlCommand(sql, Conn.Conn, tx)
            For i As Integer = 0 To nameValues.Length - 1 Step 2
                cmd.Parameters.AddWithValue(nameValues(i), If(nameValues(i + 1), DBNull.Value))
            Next
            Return cmd
        End Function

        ' Saves the terms and, when the grid was shown, its posted dictionary rows, with
        ' parameterised statements in one transaction
        Function EditRow() As Boolean
            ' One transaction covers the terms update and every grid row, so a failure part way
            ' undoes what was already written.
            Dim tx As SqlClient.SqlTransaction = Conn.Conn.BeginTransaction()
            Try
                With CompanyTerms
                    ' Zero affected rows means no CompanyTerms row has this key; the transaction
                    ' is rolled back and the NoRecord phrase becomes the failure message.
                    If Command("UPDATE [dbo].[CompanyTerms] SET [CompanyID] = @CompanyID, [Name_Unused] = @Name_Unused, [ApplicationIDs] = @ApplicationIDs WHERE [CompanyTermsID] = @CompanyTermsID", tx, _
                        "@CompanyID", .CompanyID.CurrentValue, "@Name_Unused", .Name_Unused.CurrentValue, "@ApplicationIDs", .ApplicationIDs.CurrentValue, "@CompanyTermsID", .CompanyTermsID.CurrentValue).ExecuteNonQuery() = 0 Then
                        tx.Rollback()
                        FailureMessage = Language.Phrase("NoRecord")
                        Return False
                    End If
                End With
                ' Grid rows are saved only when SetUpDetailParms chose the dictionary table for
                ' this request.
                If CompanyTerms.CurrentDetailTable = "CompanyTermsDictionary" Then
                    ' The grid's rows: key_count rows of x<n>_CompanyTermsDictionaryID and x<n>_Terms
                    For i As Integer = 1 To ew_ConvertToInt(ObjForm.GetValue("key_count"))
                        ' With key_count 2, rows 1 and 2 are updated; the CompanyTermsID condition
                        ' limits each update to dictionary rows of these terms, and a row matching
                        ' none changes nothing while the loop goes on.
                        Command("UPDATE [dbo].[CompanyTermsDictionary] SET [Terms] = @Terms WHERE [CompanyTermsDictionaryID] = @CompanyTermsDictionaryID AND [CompanyTermsID] = @CompanyTermsID", tx, _
                            "@Terms", ObjForm.GetValue("x" & i & "_Terms"), "@CompanyTermsDictionaryID", ObjForm.GetValue("x" & i & "_CompanyTermsDictionaryID"), "@CompanyTermsID", CompanyTerms.CompanyTermsID.CurrentValue).ExecuteNonQuery()
                    Next
                End If
                ' Commit comes only after the terms and all grid rows have been updated.
                tx.Commit()
                Return True
            Catch e As Exception
                ' Any exception, from the terms or a grid row, rolls back the whole transaction,
                ' and its message becomes the failure message.
                tx.Rollback()
                FailureMessage = e.Message
                Return False
            End Try
        End Function

        ' The edit values of the form; the grid gets the key of these terms
        Sub RenderRow()
            With CompanyTerms
                .Row_Rendering()
                ' CompanyList and ApplicationList build the edit values for CompanyID and
                ' ApplicationIDs; only Name_Unused is HTML-encoded here.
                .CompanyID.EditValue = .CompanyList()
                .Name_Unused.EditValue = ew_HtmlEncode(.Name_Unused.CurrentValue)
                .ApplicationIDs.EditValue = .ApplicationList()
                CompanyTermsDictionary.CompanyTermsID.CurrentValue = .CompanyTermsID.CurrentValue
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
            ' Returning False fails ValidateForm even when every required field is filled; text
            ' set in CustomError is added to gsFormError.
            Return True
        End Function
    End Class
End Class
