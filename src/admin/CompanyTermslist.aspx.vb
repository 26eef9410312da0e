' The list of the company terms (CodeFile of CompanyTermslist.aspx, compiled with it by the host)
Partial Class CompanyTermslist
    Inherits AspNetMaker9_Travel_System_Centralized

    ''' <summary>
    ''' The page object for this request; the markup reads it to show the messages, the rows, the
    ''' pager and the links.
    ''' </summary>
    Public CompanyTerms_list As cCompanyTerms_list

    ' Page Load
    Protected Sub Page_Load(ByVal sender As Object, ByVal e As System.EventArgs)
        ' It is created before Page_Init because its constructor sets up the language, the table
        ' objects and the connection that the security checks and the queries use.
        CompanyTerms_list = New cCompanyTerms_list(Me)
        CurrentPage = CompanyTerms_list
        ' Page_Init redirects a visitor who is not signed in or lacks the list right to
        ' login.aspx, and Response.Redirect ends the request, so the header and Page_Main below
        ' run only for allowed users.
        CompanyTerms_list.Page_Init()
        Response.Buffer = True
        ew_Header(False)
        CompanyTerms_list.Page_Main()
    End Sub

    ' Page Unload
    Protected Sub Page_Unload(ByVal sender As Object, ByVal e As System.EventArgs)
        ' The object is Nothing when the load failed before creating it; Dispose calls
        ' Page_Terminate with no URL, so it closes the connection without redirecting.
        If CompanyTerms_list IsNot Nothing Then CompanyTerms_list.Dispose()
    End Sub

    ' 
    '  Page class
    ' 
    Class cCompanyTerms_list
        Inherits AspNetMakerPage
        Implements IDisposable

        Public AddUrl As String = ""
        Public EditUrl As String = ""
        Public DeleteUrl As String = ""
        Public ViewUrl As String = ""
        Public ExportPrintUrl As String = ""
        Public PageHeader As String = ""
        Public PageFooter As String = ""
        ''' <summary>
        ''' Rows per page: -1 means all rows, and 0 makes SetUpStartRec return without changing the
        ''' start.
        ''' </summary>
        Public DisplayRecs As Integer
        ''' <summary>
        ''' One-based number of the first record on the shown page, which SetUpStartRec keeps on a
        ''' page boundary.
        ''' </summary>
        Public StartRec As Integer
        Public StopRec As Integer
        ''' <summary>
        ''' Number of rows matching the current filter; LoadRecordset sets it and SetUpStartRec
        ''' needs it to find the last page.
        ''' </summary>
        Public TotalRecs As Integer
        Public SearchWhere As String = ""
        Public RecCnt As Integer
        Public RowCnt As Integer
        Public RowIndex As Object
        Public KeyCount As Integer = 0
        Public ListOptions As cListOptions
        Public ExportOptions As cListOptions
        Public Recordset As SqlClient.SqlDataReader
        Public Pager As cPrevNextPager

#Region "Shared"

        ' Messages are kept in Session, so a message set before a redirect shows on the next page
        Private Property SessionMessage(ByVal name As String) As String
            Get
                ' The name gets a prefix, so "Failure_Message" reads the Session key
                ' "Travel_System_Centralized_Failure_Message", and Convert.ToString turns a
                ' missing entry into an empty string.
                Return Convert.ToString(ew_Session("Travel_System_Centralized_" & name))
            End Get
            Set(ByVal v As String)
                ew_Session("Travel_System_Centralized_" & name) = v
            End Set
        End Property

        Private Sub AddMessage(ByVal name As String, ByVal v As String)
            ' Setting a message adds to the text already waiting instead of replacing it:
            ' ew_AddMessage merges v into msg, and msg is written back.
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
            ' Each row holds the Session name, the type passed to Message_Showing, and the CSS
            ' class of the paragraph.
            Dim kinds As String(,) = {{"Message", "", "ewMessage"}, {"Success_Message", "success", "ewSuccessMessage"}, {"Failure_Message", "failure", "ewErrorMessage"}}
            For i As Integer = 0 To 2
                Dim sMessage As String = SessionMessage(kinds(i, 0))
                ' The hook gets the message by reference, so it can change or blank it, and a
                ' message blanked here is neither written nor cleared from Session.
                Message_Showing(sMessage, kinds(i, 1))
                If ew_NotEmpty(sMessage) Then
                    ew_Write("<p class=""" & kinds(i, 2) & """>" & sMessage & "</p>")
                    ' The entry is cleared after writing, so each message shows once.
                    SessionMessage(kinds(i, 0)) = ""
                End If
            Next
        End Sub

        ' Page URL, ending in "?" or "&"
        Public ReadOnly Property PageUrl() As String
            Get
                ' The URL ends in "?" or "&" so that a caller can append a parameter directly, as
                ' the constructor does with "export=print".
                Dim psUrl As String = ew_CurrentPage() & "?"
                If CompanyTerms.UseTokenInUrl Then psUrl = psUrl & "t=" & CompanyTerms.TableVar & "&" ' Add page token
                Return psUrl
            End Get
        End Property

        Public Sub ShowPageHeader()
            Dim sHeader As String = PageHeader
            ' The hook gets a copy of the header by reference and can change it before the empty
            ' test.
            Page_DataRendering(sHeader)
            If ew_NotEmpty(sHeader) Then ew_Write("<p class=""aspnetmaker"">" & sHeader & "</p>")
        End Sub

        Public Sub ShowPageFooter()
            Dim sFooter As String = PageFooter
            Page_DataRendered(sFooter)
            If ew_NotEmpty(sFooter) Then ew_Write("<p class=""aspnetmaker"">" & sFooter & "</p>")
        End Sub

        ' Table object
        Public Shadows Property CompanyTerms() As cCompanyTerms
            Get
                ' The table objects live on the parent page, so the markup and other page objects
                ' of the request share them; the constructor creates them only when they are
                ' missing.
                Return ParentPage.CompanyTerms
            End Get
            Set(ByVal Value As cCompanyTerms)
                ParentPage.CompanyTerms = Value
            End Set
        End Property

        ' Table object (the detail table, for the master/detail add link)
        Public Shadows Property CompanyTermsDictionary() As cCompanyTermsDictionary
            Get
                Return ParentPage.CompanyTermsDictionary
            End Get
            Set(ByVal Value As cCompanyTermsDictionary)
                ParentPage.CompanyTermsDictionary = Value
            End Set
        End Property

#End Region

        ' Page class constructor
        Public Sub New(ByVal APage As AspNetMaker9_Travel_System_Centralized)
            m_ParentPage = APage
            m_Page = Me
            m_PageID = "list" ' Page ID
            m_PageObjName = "CompanyTerms_list" ' Page object name
            m_PageObjTypeName = "cCompanyTerms_list"
            If Language Is Nothing Then Language = New cLanguage(Me)
            If CompanyTerms Is Nothing Then CompanyTerms = New cCompanyTerms(Me)
            ' The detail table is created here as well, and Page_Terminate disposes it together
            ' with the master table.
            If CompanyTermsDictionary Is Nothing Then CompanyTermsDictionary = New cCompanyTermsDictionary(Me)
            m_TableName = "CompanyTerms" ' Table name
            m_Table = CompanyTerms
            CurrentTable = CompanyTerms
            ' This must follow the creation of CompanyTerms, because PageUrl reads its token
            ' settings.
            ExportPrintUrl = PageUrl & "export=print"
            AddUrl = "CompanyTermsadd.aspx"
            ' A connection the page already holds is reused, and Page_Terminate disposes whichever
            ' connection is set.
            If Conn Is Nothing Then Conn = New cConnection
            ListOptions = New cListOptions
            ExportOptions = New cListOptions
            ExportOptions.Tag = "span"
            ExportOptions.Separator = "&nbsp;&nbsp;"
        End Sub

        ' Signed-in users with the list right only; the others go to the sign-in page
        Public Sub Page_Init()
            ' There are two checks: the first is for sign-in, after trying AutoLogin, and the
            ' second is for the list right, once the user level for this table is loaded. Each
            ' failure saves the current URL so that the login can return to it.
            Security = New cAdvancedSecurity(Me)
            If Not Security.IsLoggedIn() Then Security.AutoLogin()
            If Not Security.IsLoggedIn() Then
                Security.SaveLastUrl()
                Page_Terminate("login.aspx")
            End If
            Security.TablePermission_Loading()
            Security.LoadCurrentUserLevel(TableName)
            Security.TablePermission_Loaded()
            If Not Security.CanList Then
                Security.SaveLastUrl()
                Page_Terminate("login.aspx")
            End If
            Security.UserID_Loading()
            Security.LoadUserID()
            Security.UserID_Loaded()

            ' Get export parameters
            If ew_Get("export") <> "" Then
                ' An export type in the query string wins over a posted one; with neither, the
                ' current URL is kept as the place to return to after an export.
                CompanyTerms.Export = ew_Get("export")
            ElseIf ew_Post("exporttype") <> "" Then
                CompanyTerms.Export = ew_Post("exporttype")
            Else
                CompanyTerms.ExportReturnUrl = ew_CurrentUrl()
            End If
            gsExport = CompanyTerms.Export ' Used in the master page
            gsExportFile = CompanyTerms.TableVar
            ' The list options read the rights loaded above, so they must be set up after the
            ' security calls.
            SetupListOptions()
            SetupExportOptions()
            ParentPage.Page_Loading()
            ' The page's own Page_Load hook runs last, once security, export settings and options
            ' are ready.
            Page_Load()
        End Sub

        Public Overloads Sub Dispose() Implements System.IDisposable.Dispose
            Page_Terminate("")
        End Sub

        ' Runs the unload events, closes the connection and redirects when url is given
        Public Sub Page_Terminate(ByVal url As String)
            ' The unload hooks run before anything is closed, and Page_Redirecting gets url by
            ' reference, so it can change or clear it before the test below.
            Page_Unload()
            ParentPage.Page_Unloaded()
            Page_Redirecting(url)
            Conn.Dispose()
            CompanyTerms.Dispose()
            CompanyTermsDictionary.Dispose()
            ' With an empty url nothing is redirected, which is how Dispose ends a normal request.
            If ew_NotEmpty(url) Then
                HttpContext.Current.Response.Clear()
                HttpContext.Current.Response.Redirect(url)
            End If
        End Sub

        '
        ' Page main: records per page, reset and sort; the markup then loads and pages the rows
        '
        Sub Page_Main()
            ' 20 is the page size used when neither the query string nor Session gives one.
            DisplayRecs = 20
            RecCnt = 0
            SetUpDisplayRecs()
            ' The order of these steps matters: a new page size or any cmd sets the start back to
            ' 1 before the sort is read.
            ResetCmd()
            If ew_NotEmpty(CompanyTerms.Export) Then
                ListOptions.HideAllOptions()
                ExportOptions.HideAllOptions()
            End If
            SetUpSortOrder()

            ' Restore display records
            If CompanyTerms.RecordsPerPage = -1 OrElse CompanyTerms.RecordsPerPage > 0 Then
                DisplayRecs = CompanyTerms.RecordsPerPage
            Else
                DisplayRecs = 20
            End If
            LoadSortOrder()
            ' Both filters are cleared, so the list has no search and shows every row.
            CompanyTerms.SessionWhere = ""
            CompanyTerms.CurrentFilter = ""
        End Sub

        ' Records per page from RecPerPage ("all" is -1); a new size starts at the first record
        Sub SetUpDisplayRecs()
            Dim sWrk As String = ew_Get("RecPerPage")
            If sWrk = "" Then Exit Sub
            ' "15" gives 15 rows, "all" gives -1 and any other text gives 20; the choice is stored
            ' on the table and the list restarts at record 1.
            If IsNumeric(sWrk) Then
                DisplayRecs = ew_ConvertToInt(sWrk)
            ElseIf ew_SameText(sWrk, "all") Then
                DisplayRecs = -1
            Else
                DisplayRecs = 20
            End If
            CompanyTerms.RecordsPerPage = DisplayRecs
            StartRec = 1
            CompanyTerms.StartRecordNumber = StartRec
        End Sub

        ' Sort by the "order" column
        Sub SetUpSortOrder()
            ' Only a request with "order" changes the sort; each sortable field's UpdateSort runs
            ' with the chosen column and type, and paging restarts at 1.
            If ew_Get("order") <> "" Then
                CompanyTerms.CurrentOrder = ew_Get("order")
                CompanyTerms.CurrentOrderType = ew_Get("ordertype")
                CompanyTerms.UpdateSort(CompanyTerms.CompanyID)
                CompanyTerms.UpdateSort(CompanyTerms.Name_Unused)
                CompanyTerms.StartRecordNumber = 1
            End If
        End Sub

        ' The table's default order when Session holds none
        Sub LoadSortOrder()
            ' An order already held in Session is never overwritten here.
            If CompanyTerms.SessionOrderBy = "" AndAlso CompanyTerms.SqlOrderBy <> "" Then
                CompanyTerms.SessionOrderBy = CompanyTerms.SqlOrderBy
            End If
        End Sub

        ' cmd=resetsort clears the sort; any cmd returns to the first record
        Sub ResetCmd()
            Dim sCmd As String = ew_Get("cmd")
            If sCmd = "" Then Exit Sub
            ' Only "resetsort" clears the order, but any non-empty cmd also sends the list back to
            ' the first record.
            If ew_SameText(sCmd, "resetsort") Then
                CompanyTerms.SessionOrderBy = ""
                CompanyTerms.CompanyID.Sort = ""
                CompanyTerms.Name_Unused.Sort = ""
            End If
            StartRec = 1
            CompanyTerms.StartRecordNumber = StartRec
        End Sub

        ' The row links, each shown by right
        Sub SetupListOptions()
            For Each sName As String In New String() {"view", "edit", "delete"}
                ' The three links sit on the right of each row and do not wrap; their visibility
                ' follows the user's rights, and ListOptions_Load can change it afterwards.
                Dim item As cListOption = ListOptions.Add(sName)
                item.CssStyle = "white-space: nowrap;"
                item.OnLeft = False
            Next
            ListOptions.GetItem("view").Visible = Security.CanView
            ListOptions.GetItem("edit").Visible = Security.CanEdit
            ListOptions.GetItem("delete").Visible = Security.CanDelete
            ListOptions_Load()
        End Sub

        ' The row links of the current row (RenderRow sets their URLs)
        Sub RenderListOptions()
            ' LoadDefault comes first so that the bodies set below are not replaced; a link is
            ' filled in only when its item is visible and the right is held, using the URLs that
            ' RenderRow set for this row.
            ListOptions.LoadDefault()
            If Security.CanView AndAlso ListOptions.GetItem("view").Visible Then
                ListOptions.GetItem("view").Body = "<a class=""ewRowLink"" href=""" & ViewUrl & """>" & Language.Phrase("ViewLink") & "</a>"
            End If
            If Security.CanEdit AndAlso ListOptions.GetItem("edit").Visible Then
                ListOptions.GetItem("edit").Body = "<a class=""ewRowLink"" href=""" & EditUrl & """>" & Language.Phrase("EditLink") & "</a>"
            End If
            If Security.CanDelete AndAlso ListOptions.GetItem("delete").Visible Then
                ListOptions.GetItem("delete").Body = "<a class=""ewRowLink"" href=""" & DeleteUrl & """>" & Language.Phrase("DeleteLink") & "</a>"
            End If
            ListOptions_Rendered()
        End Sub

        ' The first record of the page from "start" or "pageno", else from Session, on a page
        ' boundary within the records; needs TotalRecs
        Sub SetUpStartRec()
            ' With DisplayRecs 0 nothing is computed, which avoids dividing by zero in the steps
            ' below.
            If DisplayRecs = 0 Then Exit Sub
            If ew_Get("start") <> "" AndAlso IsNumeric(ew_Get("start")) Then
                CompanyTerms.StartRecordNumber = ew_ConvertToInt(ew_Get("start"))
            ElseIf ew_Get("pageno") <> "" AndAlso IsNumeric(ew_Get("pageno")) Then
                ' With 20 rows per page, pageno 3 gives (3-1)*20+1 = 41; a "start" number wins
                ' over pageno, and without either the value in Session is used.
                CompanyTerms.StartRecordNumber = Math.Max((ew_ConvertToInt(ew_Get("pageno")) - 1) * DisplayRecs + 1, 1)
            End If
            StartRec = CompanyTerms.StartRecordNumber
            ' For example, with DisplayRecs 20, start 45 moves down to (44\20)*20+1 = 41. Start 41
            ' with only 35 records moves to the last page, (34\20)*20+1 = 21. With no records,
            ' -1\20 is 0, so the start becomes 1.
            If StartRec <= 0 Then
                StartRec = 1
            ElseIf StartRec > TotalRecs Then
                StartRec = ((TotalRecs - 1) \ DisplayRecs) * DisplayRecs + 1 ' Last page
            ElseIf (StartRec - 1) Mod DisplayRecs <> 0 Then
                StartRec = ((StartRec - 1) \ DisplayRecs) * DisplayRecs + 1 ' Page boundary
            End If
            ' The corrected number is stored back, so later requests start on the same page.
            CompanyTerms.StartRecordNumber = StartRec
        End Sub

        ' Opens the list reader and sets TotalRecs
        Function LoadRecordset() As SqlClient.SqlDataReader
            ' The filter passes through Recordset_Selecting and is written back before both
            ' queries, so the count and the rows use the same filter.
            Dim sFilter As String = CompanyTerms.CurrentFilter
            CompanyTerms.Recordset_Selecting(sFilter)
            CompanyTerms.CurrentFilter = sFilter
            ' TotalRecs must be set here before SetUpStartRec runs.
            TotalRecs = ew_ConvertToInt(Conn.ExecuteScalar(CompanyTerms.SelectCountSQL))
            Dim drRs As SqlClient.SqlDataReader = Conn.GetDataReader(CompanyTerms.ListSQL)
            ' The hook sees the open reader before the caller gets it.
            CompanyTerms.Recordset_Selected(drRs)
            Return drRs
        End Function

        ' The values of the reader's current row
        Sub LoadRowValues(ByVal dr As SqlClient.SqlDataReader)
            If dr Is Nothing Then Exit Sub
            ' Row_Selected receives the whole row before its values are copied onto the table's
            ' fields.
            Dim row As System.Collections.Specialized.OrderedDictionary = Conn.GetRow(dr)
            CompanyTerms.Row_Selected(row)
            CompanyTerms.CompanyTermsID.DbValue = row("CompanyTermsID")
            CompanyTerms.CompanyID.DbValue = row("CompanyID")
            CompanyTerms.Name_Unused.DbValue = row("Name_Unused")
            CompanyTerms.ApplicationIDs.DbValue = row("ApplicationIDs")
        End Sub

        ' The row's URLs and view values: CompanyID as the company's name
        Sub RenderRow()
            ' The URLs are taken per row because RenderListOptions builds the row links from them.
            ViewUrl = CompanyTerms.ViewUrl
            EditUrl = CompanyTerms.EditUrl
            DeleteUrl = CompanyTerms.DeleteUrl
            CompanyTerms.Row_Rendering()
            If CompanyTerms.RowType = EW_ROWTYPE_VIEW Then
                ' The view shows the company's name, looked up from the stored CompanyID, instead
                ' of the ID itself.
                CompanyTerms.CompanyID.ViewValue = CompanyTerms.CompanyName(CompanyTerms.CompanyID.CurrentValue)
                CompanyTerms.Name_Unused.ViewValue = CompanyTerms.Name_Unused.CurrentValue
            End If
            ' Row_Rendered is skipped only for the aggregate-init row type.
            If CompanyTerms.RowType <> EW_ROWTYPE_AGGREGATEINIT Then CompanyTerms.Row_Rendered()
        End Sub

        ' The printer-friendly link; none while exporting
        Sub SetupExportOptions()
            ' The print link points to ExportPrintUrl; while an export is running it is hidden
            ' here, and Page_Main hides it again.
            Dim item As cListOption = ExportOptions.Add("print")
            item.Body = "<a href=""" & ExportPrintUrl & """>" & Language.Phrase("PrinterFriendly") & "</a>"
            If ew_NotEmpty(CompanyTerms.Export) Then ExportOptions.HideAllOptions()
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

        ' ListOptions Load event
        Sub ListOptions_Load()
        End Sub

        ' ListOptions Rendered event
        Sub ListOptions_Rendered()
        End Sub
    End Class
End Class
