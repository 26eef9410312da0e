' Serves a read-only view of a single Agents record, looked up by the AgentID query-string value.
' The outer page's Page_Load builds a cAgents_view object and runs Page_Init and then Page_Main.
' Page_Init checks login and view rights and reads the export settings. Page_Main loads the row
' through LoadRow and LoadRowValues, then RenderRow turns the raw values into display values,
' lookup names and links. Status messages travel between requests in three session keys until
' ShowMessage writes them out and clears them. Page_Terminate runs the unload hooks, disposes the
' connection and table objects, and can redirect.
Option Strict Off
Option Explicit On

Imports System.Web

Partial Public Class Agentsview
    Inherits AspNetMaker9_Travel_System_Centralized

    Public Agents_view As cAgents_view

    '
    ' Page Load event.
    '
    Protected Sub Page_Load(sender As Object, e As System.EventArgs)
        ' Page_Init must run before the header is written, because it can redirect to the login or
        ' list page. Page_Main runs only after that, and relies on the security state and export
        ' settings Page_Init has set.
        Agents_view = New cAgents_view(Me)
        CurrentPage = Agents_view
        Agents_view.Page_Init()
        Response.Buffer = True
        ew_Header(False)
        Agents_view.Page_Main()
    End Sub

    '
    ' Page Unload event.
    '
    Protected Sub Page_Unload(sender As Object, e As System.EventArgs)
        ' Dispose calls Page_Terminate with an empty URL, so this path releases the connection and
        ' table objects without redirecting.
        If Not Agents_view Is Nothing Then ' Check for Nothing
            Agents_view.Dispose()
        End If
    End Sub

    Public Class cAgents_view
        Inherits AspNetMakerPage
        Implements IDisposable

        ''' <summary>
        ''' Scratch state shared across the page; RenderRow reuses the filter, SQL, WHERE and reader
        ''' fields for each of its lookups, overwriting them every time.
        ''' </summary>
        Private RsWrk As System.Collections.ArrayList ' Recordset
        Private drWrk As Data.Common.DbDataReader ' Data reader
        Private sSqlWrk As String ' SQL string
        Private sWhereWrk As String ' Where string
        Private sFilterWrk As String ' Filter string
        Private arwrk() As String ' Note: Do not declare variable and array with same name)
        Private alwrk As System.Collections.ArrayList ' Used as arwrk(), but not applicable to array functions
        Private odwrk As System.Collections.Specialized.OrderedDictionary ' Use with AddFilter/GetFilter
        Private armultiwrk() As String ' Multi column values
        ' ---------------------------------------------------------
        ' Class level codes
        '
        Public AddUrl As String = ""
        Public EditUrl As String = ""
        Public CopyUrl As String = ""
        Public DeleteUrl As String = ""
        Public ViewUrl As String = ""
        Public ListUrl As String = ""
        Public ExportPrintUrl As String = ""
        Public ExportHtmlUrl As String = ""
        Public ExportExcelUrl As String = ""
        Public ExportWordUrl As String = ""
        Public ExportXmlUrl As String = ""
        Public ExportCsvUrl As String = ""
        Public ExportPdfUrl As String = ""
        Public InlineAddUrl As String = ""
        Public InlineCopyUrl As String = ""
        Public InlineEditUrl As String = ""
        Public GridAddUrl As String = ""
        Public GridEditUrl As String = ""
        Public MultiDeleteUrl As String = ""
        Public MultiUpdateUrl As String = ""
        Public PageHeader As String = ""
        Public PageFooter As String = ""
        ''' <summary>
        ''' Paging counters, read only by SetUpStartRec; a DisplayRecs value of 0 (the Integer
        ''' default) makes SetUpStartRec return at once.
        ''' </summary>
        Public DisplayRecs As Integer
        Public StartRec As Integer
        Public StopRec As Integer
        Public TotalRecs As Integer
        Public RecRange As Integer
        Public RecCnt As Integer
        '
        ' Message
        ' 
        Public Property Message() As String
            Get
                ' Each message property is backed by its own session key, so a message set on one
                ' request survives a redirect and shows on the next page that calls ShowMessage.
                Return ew_Session("Travel_System_Centralized_Message")
            End Get
            Set(v As String)
                ' The setter does not replace the stored text: it passes the current session text
                ' and the new text to ew_AddMessage and writes the resulting msg back under the
                ' same key.
                Dim msg As String = Convert.ToString(ew_Session("Travel_System_Centralized_Message"))
                ew_AddMessage(msg, v)
                ew_Session("Travel_System_Centralized_Message") = msg
            End Set
        End Property

        '
        ' Failure message
        '
        Public Property FailureMessage() As String
            Get
                Return ew_Session("Travel_System_Centralized_Failure_Message")
            End Get
            Set(v As String)
                Dim msg As String = Convert.ToString(ew_Session("Travel_System_Centralized_Failure_Message"))
                ew_AddMessage(msg, v)
                ew_Session("Travel_System_Centralized_Failure_Message") = msg
            End Set
        End Property

        '
        ' Success message
        '
        Public Property SuccessMessage() As String
            Get
                Return ew_Session("Travel_System_Centralized_Success_Message")
            End Get
            Set(v As String)
                Dim msg As String = Convert.ToString(ew_Session("Travel_System_Centralized_Success_Message"))
                ew_AddMessage(msg, v)
                ew_Session("Travel_System_Centralized_Success_Message") = msg
            End Set
        End Property

        '
        ' Show message
        '
        Public Sub ShowMessage()
            Dim sMessage As String
            ' Messages are shown in a fixed order: general, then success, then failure, each in
            ' its own paragraph CSS class.
            sMessage = Message
            ' Message_Showing takes msg ByRef, so it can rewrite the text; if it empties it,
            ' nothing is written and the session value is left as it was.
            Message_Showing(sMessage, "")
            If ew_NotEmpty(sMessage) Then ' Message in Session, display
                ew_Write("<p class=""ewMessage"">" & sMessage & "</p>")
                ew_Session("Travel_System_Centralized_Message") = "" ' Clear message in Session
            End If
            sMessage = SuccessMessage
            Message_Showing(sMessage, "success")
            If ew_NotEmpty(sMessage) Then ' Message in Session, display
                ew_Write("<p class=""ewSuccessMessage"">" & sMessage & "</p>")
                ew_Session("Travel_System_Centralized_Success_Message") = "" ' Clear message in Session
            End If
            sMessage = FailureMessage
            Message_Showing(sMessage, "failure")
            If ew_NotEmpty(sMessage) Then ' Message in Session, display
                ew_Write("<p class=""ewErrorMessage"">" & sMessage & "</p>")
                ew_Session("Travel_System_Centralized_Failure_Message") = "" ' Clear message in Session
            End If
        End Sub

        ' Show Page Header
        Public Sub ShowPageHeader()
            Dim sHeader As String = PageHeader
            Page_DataRendering(sHeader)
            If ew_NotEmpty(sHeader) Then
                ew_Write("<p class=""aspnetmaker"">" & sHeader & "</p>")
            End If
        End Sub

        ' Show Page Footer
        Public Sub ShowPageFooter()
            Dim sFooter As String = PageFooter
            Page_DataRendered(sFooter)
            If ew_NotEmpty(sFooter) Then
                ew_Write("<p class=""aspnetmaker"">" & sFooter & "</p>")
            End If
        End Sub

        ' Validate page request
        Public Function IsPageRequest() As Boolean
            ' With tokens in URLs, a request counts as this page's only when a "t" value names
            ' this table. The query-string "t" is checked after the form "t", so it wins: form t
            ' matching but query t naming another table gives False. With no "t" anywhere the
            ' result is False, and without tokens every request passes.
            If Agents.UseTokenInUrl Then
                Dim bPostBack As Boolean = False
                If Not ObjForm Is Nothing Then
                    bPostBack = (Agents.TableVar = ObjForm.GetValue("t"))
                End If
                If ew_Get("t") <> "" Then
                    bPostBack = (Agents.TableVar = ew_Get("t"))
                End If
                Return bPostBack
            Else
                Return True
            End If
        End Function

        ' Page URL
        Public Overloads ReadOnly Property PageUrl() As String
            Get
                ' The URL always ends in "?" or "&", so callers can append "name=value" directly,
                ' as the constructor does with "export=print".
                Dim sUrl As String = ew_CurrentPage() & "?"
                If Agents.UseTokenInUrl Then sUrl = sUrl & "t=" & Agents.TableVar & "&" ' Add page token
                Return sUrl
            End Get
        End Property

        Public ReadOnly Property AspNetPage() As Agentsview
            Get
                ' m_ParentPage is set in the constructor to the page passed in; this cast assumes
                ' that page is an Agentsview.
                Return CType(m_ParentPage, Agentsview)
            End Get
        End Property

        Public Shadows Property Agents() As cAgents
            Get
                ' The table object lives on the parent page, not here; the getter and setter only
                ' forward to ParentPage.Agents.
                Return ParentPage.Agents
            End Get
            Set(v As cAgents)
                ParentPage.Agents = v
            End Set
        End Property

        Public Shadows Property Users() As cUsers
            Get
                Return ParentPage.Users
            End Get
            Set(v As cUsers)
                ParentPage.Users = v
            End Set
        End Property

        ' Constructor
        Sub New(ByRef APage As AspNetMaker9_Travel_System_Centralized)

            ' Initialize
            m_ParentPage = APage
            ' These identity fields are set before anything else, so the Agents and Users
            ' properties below can reach ParentPage.
            m_Page = Me
            m_PageID = "view"
            m_PageObjName = "Agents_view"
            m_PageObjTypeName = "cAgents_view"

            ' Table Name (for backward compatibility)
            If Language Is Nothing Then Language = New cLanguage(Me)
            ' Table objects are created only if the parent page does not already hold one, so an
            ' existing instance is reused.
            If Agents Is Nothing Then Agents = New cAgents(Me)
            If Users Is Nothing Then Users = New cUsers(Me)
            m_TableName = "Agents"

            ' Table Object (for backward compatibility)
            m_Table = Agents
            CurrentTable = Agents

            ' Export settings
            Dim sExportLink As String
            sExportLink = ""
            ' The record key from the query string is copied into every export URL, URL-encoded.
            ' With AgentID=5, ExportPrintUrl becomes PageUrl followed by "export=print&AgentID=5".
            If ew_NotEmpty(ew_Get("AgentID")) Then
                RecKey("AgentID") = ew_Get("AgentID")
                sExportLink = sExportLink & "&AgentID=" & ew_UrlEncode(RecKey("AgentID"))
            End If
            ExportPrintUrl = PageUrl & "export=print" & sExportLink
            ExportHtmlUrl = PageUrl & "export=html" & sExportLink
            ExportExcelUrl = PageUrl & "export=excel" & sExportLink
            ExportWordUrl = PageUrl & "export=word" & sExportLink
            ExportXmlUrl = PageUrl & "export=xml" & sExportLink
            ExportCsvUrl = PageUrl & "export=csv" & sExportLink
            ExportPdfUrl = PageUrl & "export=pdf" & sExportLink

            ' Database connection
            If Conn Is Nothing Then
                Conn = New cConnection
            End If

            ' ExportOptions
            ExportOptions = New cListOptions
            ' Export links are rendered inside span tags and separated by two non-breaking spaces.
            ExportOptions.Tag = "span"
            ExportOptions.Separator = "&nbsp;&nbsp;"
        End Sub

        '
        ' Init page object
        '
        Sub Page_Init()
            ' The login check runs twice. The first pass tries AutoLogin and redirects if that
            ' fails. The second runs after the user level for this table is loaded, and is
            ' followed by the CanView check. A user who is logged in but lacks view rights is sent
            ' to the list page, not the login page.
            Dim Charset As String

            ' Init security object
            Security = New cAdvancedSecurity(Me)

            ' Security
            If Not Security.IsLoggedIn() Then Security.AutoLogin()
            If Not Security.IsLoggedIn() Then
                Security.SaveLastUrl()
                ' Page_Terminate redirects with Response.Redirect, which by default ends the
                ' response, so the rest of Page_Init does not run for an anonymous user.
                Page_Terminate("login.aspx")
            End If
            Security.TablePermission_Loading()
            Security.LoadCurrentUserLevel(TableName)
            Security.TablePermission_Loaded()
            If Not Security.IsLoggedIn() Then
                Security.SaveLastUrl()
                Page_Terminate("login.aspx")
            End If
            If Not Security.CanView Then
                Security.SaveLastUrl()
                Page_Terminate("Agentslist.aspx")
            End If
            ' The user ID is loaded only for a logged-in user, between its two event hooks.
            Security.UserID_Loading()
            If Security.IsLoggedIn() Then Security.LoadUserID()
            Security.UserID_Loaded()

            ' Get export parameters
            If ew_Get("export") <> "" Then
                Agents.Export = ew_Get("export")
            ElseIf ew_Post("exporttype") <> "" Then
                Agents.Export = ew_Post("exporttype")
            Else
                Agents.ExportReturnUrl = ew_CurrentUrl()
            End If
            gsExport = Agents.Export ' Get export parameter, used in header
            ' gsExport and gsExportFile are globals read when the header is written. The file name
            ' is TableVar plus "_" and the key, so AgentID 5 gives TableVar followed by "_5", and
            ' no underscore is added if TableVar is empty.
            gsExportFile = Agents.TableVar ' Get export file, used in header
            Charset = IIf(ew_NotEmpty("utf-8"), ";charset=utf-8", "")
            If ew_Get("AgentID") <> "" Then
                If gsExportFile <> "" Then gsExportFile &= "_"
                gsExportFile &= ew_Get("AgentID")
            End If

            ' Setup export options
            SetupExportOptions()

            ' Common Page Loading event (in design)
            ParentPage.Page_Loading()

            ' Page Load event
            Page_Load()

        End Sub

        '
        ' Page terminate
        '
        Overloads Sub Dispose() Implements IDisposable.Dispose
            Page_Terminate("")
        End Sub

        ''' <summary>
        ''' Teardown order: the page unload hook, then the global unload hook, then
        ''' Page_Redirecting, which gets url ByRef and may change or clear the target. The
        ''' connection and table objects are then disposed, and the redirect happens only if a URL
        ''' is left.
        ''' </summary>
        Sub Page_Terminate(url As String)

            ' Page Unload event
            Page_Unload()

            ' Global Page Unloaded event (in userfn*.vb)
            ParentPage.Page_Unloaded()

            ' Global Page Redirecting event (in userfn*.vb)
            Page_Redirecting(url)

            ' Close connection
            Conn.Dispose()
            Agents.Dispose()
            Users.Dispose()

            ' Go to URL if specified
            If ew_NotEmpty(url) Then
                ' The response buffer is cleared first, so anything already written does not go
                ' out with the redirect.
                HttpContext.Current.Response.Clear()
                HttpContext.Current.Response.Redirect(url)
            End If
        End Sub

        ' Class variables
        Public RecKey As New System.Collections.Hashtable
        Public SearchWhere As String = "" ' Search WHERE clause
        Public DbMasterFilter As String
        Public DbDetailFilter As String
        Public MasterRecordExists As Boolean

        '
        ' Page main
        '
        Sub Page_Main()
            ' A return URL is only recorded during the checks below. The single Page_Terminate
            ' call after the Select performs the redirect, so a missing key, a missing row or a
            ' rejected request all end on the list page.
            Dim sReturnUrl As String = ""
            Dim bMatchRecord As Boolean = False

            ' Load current record
            If IsPageRequest() Then ' Validate request
                If ew_Get("AgentID") <> "" Then
                    ' The key is stored both on the field, where KeyFilter reads it, and in
                    ' RecKey, which the email export link serializes.
                    Agents.AgentID.QueryStringValue = ew_Get("AgentID")
                    RecKey("AgentID") = Agents.AgentID.QueryStringValue
                Else
                    sReturnUrl = "Agentslist.aspx" ' Return to list
                End If

                ' Set up inline action
                Agents.CurrentAction = "I"

                ' Get action
                Select Case Agents.CurrentAction
                    Case "I" ' Get a record to display

                        If Not LoadRow() Then ' Load record based on key
                            ' The "NoRecord" text is added only when no success or failure message
                            ' is already pending, so an earlier, more specific message is not
                            ' buried.
                            If ew_Empty(SuccessMessage) AndAlso ew_Empty(FailureMessage) Then
                                FailureMessage = Language.Phrase("NoRecord") ' Set no record message
                            End If
                            sReturnUrl = "Agentslist.aspx" ' No matching record, return to list
                        End If

                End Select
            Else
                sReturnUrl = "Agentslist.aspx" ' Not page request, return to list
            End If
            If sReturnUrl <> "" Then
                Page_Terminate(sReturnUrl)
            End If

            ' Render row
            Agents.RowType = EW_ROWTYPE_VIEW
            Agents.ResetAttrs()
            RenderRow()
        End Sub

        ' Set up starting record parameters
        Sub SetUpStartRec()
            ' Computes the first record of the current page, aligned to a page boundary. With
            ' DisplayRecs 10 and TotalRecs 45, pageno=9 gives 81. That is clamped to the last
            ' page's first record, ((45-1)\10)*10+1 = 41.
            If DisplayRecs = 0 Then
                Return
            End If

            ' Check for a START parameter
            If IsPageRequest() Then
                ' An explicit "start" beats "pageno". Either value is saved in
                ' Agents.StartRecordNumber and read back below, so a value from an earlier request
                ' is used when neither is given.
                If ew_Get("start") <> "" AndAlso IsNumeric(ew_Get("start")) Then
                    StartRec = ew_ConvertToInt(ew_Get("start"))
                    Agents.StartRecordNumber = StartRec
                ElseIf ew_Get("pageno") <> "" AndAlso IsNumeric(ew_Get("pageno")) Then
                    Dim pageNo As Integer = ew_ConvertToInt(ew_Get("pageno"))
                    StartRec = (pageNo - 1) * DisplayRecs + 1
                    If StartRec <= 0 Then
                        StartRec = 1
                    ElseIf StartRec >= ((TotalRecs - 1) \ DisplayRecs) * DisplayRecs + 1 Then
                        StartRec = ((TotalRecs - 1) \ DisplayRecs) * DisplayRecs + 1
                    End If
                    Agents.StartRecordNumber = StartRec
                End If
            End If
            StartRec = Agents.StartRecordNumber

            ' Check if correct start record counter
            If StartRec <= 0 Then ' Avoid invalid start record counter
                ' Out-of-range values are corrected in order: below 1 becomes 1, and past
                ' TotalRecs moves to the last page's first record. With TotalRecs 0, (-1)\10
                ' truncates to 0, so StartRec becomes 1.
                StartRec = 1 ' Reset start record counter
                Agents.StartRecordNumber = StartRec
            ElseIf StartRec > TotalRecs Then ' Avoid starting record > total records
                StartRec = ((TotalRecs - 1) \ DisplayRecs) * DisplayRecs + 1 ' Point to last page first record
                Agents.StartRecordNumber = StartRec
            ElseIf ((StartRec - 1) Mod DisplayRecs <> 0) Then
                ' A start that is not on a page boundary is moved back to the page's first record:
                ' start=23 with DisplayRecs 10 gives ((22)\10)*10+1 = 21.
                StartRec = ((StartRec - 1) \ DisplayRecs) * DisplayRecs + 1 ' Point to page boundary
                Agents.StartRecordNumber = StartRec
            End If
        End Sub

        ' Load row based on key values
        Function LoadRow() As Boolean
            ' KeyFilter is built from the AgentID value set in Page_Main. It is handed to
            ' Row_Selecting and then stored as CurrentFilter, so Agents.SQL yields the query for
            ' that one record.
            Dim sFilter = Agents.KeyFilter
            Dim drRow As SqlClient.SqlDataReader = Nothing

            ' Call Row Selecting event
            Agents.Row_Selecting(sFilter)
            Agents.CurrentFilter = sFilter

            ' Load sql based on filter
            Dim sSql = Agents.SQL
            Try
                drRow = Conn.GetTempDataReader(sSql)
                ' Only the first row read is used. An empty result or any exception gives False,
                ' and the Finally block closes the temporary reader either way.
                If Not drRow.Read Then
                    LoadRow = False
                Else
                    Call LoadRowValues(drRow)
                    LoadRow = True
                End If
            Catch
                LoadRow = False
            Finally
                Conn.CloseTempDataReader()
            End Try
        End Function

        ' Load row values from recordset
        Sub LoadRowValues(ByRef dr As SqlClient.SqlDataReader)
            If dr Is Nothing Then Return
            ' The reader's current row is copied into an ordered dictionary keyed by column name,
            ' and Row_Selected sees that dictionary before the fields are filled from it.
            Dim row As System.Collections.Specialized.OrderedDictionary = Conn.GetRow(dr)

            ' Call Row Selected event
            Agents.Row_Selected(row)
            Agents.AgentID.DbValue = row("AgentID")
            Agents.AgentName_Unused.DbValue = row("AgentName_Unused")
            Agents.CountryID.DbValue = row("CountryID")
            Agents.Phone.DbValue = row("Phone")
            Agents.Fax.DbValue = row("Fax")
            ' The "Email" column is stored in the field object named zEmail.
            Agents.zEmail.DbValue = row("Email")
            Agents.WebSite.DbValue = row("WebSite")
            Agents.HotLine.DbValue = row("HotLine")
            Agents.SenderEmail.DbValue = row("SenderEmail")
            Agents.SenderName.DbValue = row("SenderName")
            Agents.BCC.DbValue = row("BCC")
            Agents.GoogleMap.DbValue = row("GoogleMap")
            ' Show is normalized to the string "1" or "0"; RenderRow compares against "1" to pick
            ' the display caption.
            Agents.Show.DbValue = IIf(ew_ConvertToBool(row("Show")), "1", "0")
            Agents.UserID_Add.DbValue = row("UserID_Add")
            Agents.Date_Add.DbValue = row("Date_Add")
            Agents.UserID_Edit.DbValue = row("UserID_Edit")
            Agents.Date_Edit.DbValue = row("Date_Edit")
        End Sub

        ' Render row values based on field settings
        Sub RenderRow()

            ' Call Row_Rendering event
            AddUrl = Agents.AddUrl
            EditUrl = Agents.EditUrl
            CopyUrl = Agents.CopyUrl
            DeleteUrl = Agents.DeleteUrl
            ListUrl = Agents.ListUrl
            Agents.Row_Rendering()

            ' Common render codes for all row types
            ' AgentID
            ' AgentName_Unused
            ' CountryID
            ' Phone
            ' Fax
            ' Email
            ' WebSite
            ' HotLine
            ' SenderEmail
            ' SenderName
            ' BCC
            ' GoogleMap
            ' Show
            ' UserID_Add
            ' Date_Add
            ' UserID_Edit
            ' Date_Edit

            If (Agents.RowType = EW_ROWTYPE_VIEW) Then ' View row

                ' AgentID
                Agents.AgentID.ViewValue = Agents.AgentID.CurrentValue
                Agents.AgentID.ViewCustomAttributes = ""

                ' AgentName_Unused
                Agents.AgentName_Unused.ViewValue = Agents.AgentName_Unused.CurrentValue
                Agents.AgentName_Unused.ViewCustomAttributes = ""

                ' CountryID
                If ew_NotEmpty(Agents.CountryID.CurrentValue) Then
                    ' The CountryID is shown as the country name. The lookup joins the
                    ' active-country condition and the key filter with AND, so CountryID 7 gives
                    ' "SELECT [Name_Unused] FROM [dbo].[Country] WHERE ([IsActiveWebsite] = 1) AND
                    ' ([CountryID] = 7) ORDER BY [Name_Unused] Asc". If no row matches, including
                    ' an inactive country, the raw ID is shown instead.
                    sFilterWrk = "[CountryID] = " & ew_AdjustSql(Agents.CountryID.CurrentValue) & ""
                    sSqlWrk = "SELECT [Name_Unused] FROM [dbo].[Country]"
                    sWhereWrk = ""
                    sLookupTblFilter = "[IsActiveWebsite] = 1"
                    If ew_NotEmpty(sLookupTblFilter) Then
                        If sWhereWrk <> "" Then sWhereWrk = sWhereWrk & " AND "
                        sWhereWrk = sWhereWrk & "(" & sLookupTblFilter & ")"
                    End If
                    If sFilterWrk <> "" Then
                        If sWhereWrk <> "" Then sWhereWrk = sWhereWrk & " AND "
                        sWhereWrk = sWhereWrk & "(" & sFilterWrk & ")"
                    End If
                    If sWhereWrk <> "" Then sSqlWrk = sSqlWrk & " WHERE " & sWhereWrk
                    sSqlWrk = sSqlWrk & " ORDER BY [Name_Unused] Asc"
                    drWrk = Conn.GetTempDataReader(sSqlWrk)
                    If drWrk.Read Then
                        Agents.CountryID.ViewValue = drWrk("Name_Unused")
                    Else
                        Agents.CountryID.ViewValue = Agents.CountryID.CurrentValue
                    End If
                    Conn.CloseTempDataReader()
                Else
                    ' An empty CountryID skips the lookup and sets the view value to DBNull.
                    Agents.CountryID.ViewValue = DBNull.Value
                End If
                Agents.CountryID.ViewCustomAttributes = ""

                ' Phone
                Agents.Phone.ViewValue = Agents.Phone.CurrentValue
                Agents.Phone.ViewCustomAttributes = ""

                ' Fax
                Agents.Fax.ViewValue = Agents.Fax.CurrentValue
                Agents.Fax.ViewCustomAttributes = ""

                ' Email
                Agents.zEmail.ViewValue = Agents.zEmail.CurrentValue
                Agents.zEmail.ViewCustomAttributes = ""

                ' WebSite
                Agents.WebSite.ViewValue = Agents.WebSite.CurrentValue
                Agents.WebSite.ViewCustomAttributes = ""

                ' HotLine
                Agents.HotLine.ViewValue = Agents.HotLine.CurrentValue
                Agents.HotLine.ViewCustomAttributes = ""

                ' SenderEmail
                Agents.SenderEmail.ViewValue = Agents.SenderEmail.CurrentValue
                Agents.SenderEmail.ViewCustomAttributes = ""

                ' SenderName
                Agents.SenderName.ViewValue = Agents.SenderName.CurrentValue
                Agents.SenderName.ViewCustomAttributes = ""

                ' BCC
                Agents.BCC.ViewValue = Agents.BCC.CurrentValue
                Agents.BCC.ViewCustomAttributes = ""

                ' GoogleMap
                Agents.GoogleMap.ViewValue = Agents.GoogleMap.CurrentValue
                Agents.GoogleMap.ViewCustomAttributes = ""

                ' Show
                If Convert.ToString(Agents.Show.CurrentValue) = "1" Then
                    ' Show displays tag caption 1 for "1" and caption 2 for anything else, falling
                    ' back to "Y" or "N" when the caption is empty.
                    Agents.Show.ViewValue = IIf(Agents.Show.FldTagCaption(1) <> "", Agents.Show.FldTagCaption(1), "Y")
                Else
                    Agents.Show.ViewValue = IIf(Agents.Show.FldTagCaption(2) <> "", Agents.Show.FldTagCaption(2), "N")
                End If
                Agents.Show.ViewCustomAttributes = ""

                ' UserID_Add
                If ew_NotEmpty(Agents.UserID_Add.CurrentValue) Then
                    ' The user who added the record is shown by FullName from the Users table; if
                    ' no user matches, the numeric ID is shown, and an empty ID gives DBNull.
                    sFilterWrk = "[UserID] = " & ew_AdjustSql(Agents.UserID_Add.CurrentValue) & ""
                    sSqlWrk = "SELECT [FullName] FROM [dbo].[Users]"
                    sWhereWrk = ""
                    If sFilterWrk <> "" Then
                        If sWhereWrk <> "" Then sWhereWrk = sWhereWrk & " AND "
                        sWhereWrk = sWhereWrk & "(" & sFilterWrk & ")"
                    End If
                    If sWhereWrk <> "" Then sSqlWrk = sSqlWrk & " WHERE " & sWhereWrk
                    drWrk = Conn.GetTempDataReader(sSqlWrk)
                    If drWrk.Read Then
                        Agents.UserID_Add.ViewValue = drWrk("FullName")
                    Else
                        Agents.UserID_Add.ViewValue = Agents.UserID_Add.CurrentValue
                    End If
                    Conn.CloseTempDataReader()
                Else
                    Agents.UserID_Add.ViewValue = DBNull.Value
                End If
                Agents.UserID_Add.ViewCustomAttributes = ""

                ' Date_Add
                Agents.Date_Add.ViewValue = Agents.Date_Add.CurrentValue
                ' The date is formatted with ew_FormatDateTime, using the same format argument as
                ' Date_Edit below.
                Agents.Date_Add.ViewValue = ew_FormatDateTime(Agents.Date_Add.ViewValue, 11)
                Agents.Date_Add.ViewCustomAttributes = ""

                ' UserID_Edit
                If ew_NotEmpty(Agents.UserID_Edit.CurrentValue) Then
                    ' Same lookup as UserID_Add, applied to the user who last edited the record.
                    sFilterWrk = "[UserID] = " & ew_AdjustSql(Agents.UserID_Edit.CurrentValue) & ""
                    sSqlWrk = "SELECT [FullName] FROM [dbo].[Users]"
                    sWhereWrk = ""
                    If sFilterWrk <> "" Then
                        If sWhereWrk <> "" Then sWhereWrk = sWhereWrk & " AND "
                        sWhereWrk = sWhereWrk & "(" & sFilterWrk & ")"
                    End If
                    If sWhereWrk <> "" Then sSqlWrk = sSqlWrk & " WHERE " & sWhereWrk
                    drWrk = Conn.GetTempDataReader(sSqlWrk)
                    If drWrk.Read Then
                        Agents.UserID_Edit.ViewValue = drWrk("FullName")
                    Else
                        Agents.UserID_Edit.ViewValue = Agents.UserID_Edit.CurrentValue
                    End If
                    Conn.CloseTempDataReader()
                Else
                    Agents.UserID_Edit.ViewValue = DBNull.Value
                End If
                Agents.UserID_Edit.ViewCustomAttributes = ""

                ' Date_Edit
                Agents.Date_Edit.ViewValue = Agents.Date_Edit.CurrentValue
                Agents.Date_Edit.ViewValue = ew_FormatDateTime(Agents.Date_Edit.ViewValue, 11)
                Agents.Date_Edit.ViewCustomAttributes = ""

                ' AgentID
                Agents.AgentID.LinkCustomAttributes = ""
                Agents.AgentID.HrefValue = ""
                Agents.AgentID.TooltipValue = ""

                ' AgentName_Unused
                Agents.AgentName_Unused.LinkCustomAttributes = ""
                Agents.AgentName_Unused.HrefValue = ""
                Agents.AgentName_Unused.TooltipValue = ""

                ' CountryID
                Agents.CountryID.LinkCustomAttributes = ""
                Agents.CountryID.HrefValue = ""
                Agents.CountryID.TooltipValue = ""

                ' Phone
                Agents.Phone.LinkCustomAttributes = ""
                Agents.Phone.HrefValue = ""
                Agents.Phone.TooltipValue = ""

                ' Fax
                Agents.Fax.LinkCustomAttributes = ""
                Agents.Fax.HrefValue = ""
                Agents.Fax.TooltipValue = ""

                ' Email
                Agents.zEmail.LinkCustomAttributes = ""
                If Not IsDBNull(Agents.zEmail.CurrentValue) Then
                    ' The mailto link uses the view value when it is not empty and the raw value
                    ' otherwise. During an export, ew_ConvertFullUrl is applied to the href.
                    Agents.zEmail.HrefValue = "mailto:" & IIf(ew_NotEmpty(Agents.zEmail.ViewValue), Convert.ToString(Agents.zEmail.ViewValue), Convert.ToString(Agents.zEmail.CurrentValue)) ' Add prefix
                    Agents.zEmail.LinkAttrs("target") = "_blank" ' Add target
                    If Agents.Export <> "" Then Agents.zEmail.HrefValue = ew_ConvertFullUrl(Convert.ToString(Agents.zEmail.HrefValue))
                Else
                    Agents.zEmail.HrefValue = ""
                End If
                Agents.zEmail.TooltipValue = ""

                ' WebSite
                Agents.WebSite.LinkCustomAttributes = ""
                If Not IsDBNull(Agents.WebSite.CurrentValue) Then
                    ' The website link uses the stored value itself as the href, with no prefix
                    ' added, and opens in a new window.
                    Agents.WebSite.HrefValue = IIf(ew_NotEmpty(Agents.WebSite.ViewValue), Convert.ToString(Agents.WebSite.ViewValue), Convert.ToString(Agents.WebSite.CurrentValue)) ' Add prefix/suffix
                    Agents.WebSite.LinkAttrs("target") = "_blank" ' Add target
                    If Agents.Export <> "" Then Agents.WebSite.HrefValue = ew_ConvertFullUrl(Convert.ToString(Agents.WebSite.HrefValue))
                Else
                    Agents.WebSite.HrefValue = ""
                End If
                Agents.WebSite.TooltipValue = ""

                ' HotLine
                Agents.HotLine.LinkCustomAttributes = ""
                Agents.HotLine.HrefValue = ""
                Agents.HotLine.TooltipValue = ""

                ' SenderEmail
                Agents.SenderEmail.LinkCustomAttributes = ""
                Agents.SenderEmail.HrefValue = ""
                Agents.SenderEmail.TooltipValue = ""

                ' SenderName
                Agents.SenderName.LinkCustomAttributes = ""
                Agents.SenderName.HrefValue = ""
                Agents.SenderName.TooltipValue = ""

                ' BCC
                Agents.BCC.LinkCustomAttributes = ""
                Agents.BCC.HrefValue = ""
                Agents.BCC.TooltipValue = ""

                ' GoogleMap
                Agents.GoogleMap.LinkCustomAttributes = ""
                Agents.GoogleMap.HrefValue = ""
                Agents.GoogleMap.TooltipValue = ""

                ' Show
                Agents.Show.LinkCustomAttributes = ""
                Agents.Show.HrefValue = ""
                Agents.Show.TooltipValue = ""

                ' UserID_Add
                Agents.UserID_Add.LinkCustomAttributes = ""
                Agents.UserID_Add.HrefValue = ""
                Agents.UserID_Add.TooltipValue = ""

                ' Date_Add
                Agents.Date_Add.LinkCustomAttributes = ""
                Agents.Date_Add.HrefValue = ""
                Agents.Date_Add.TooltipValue = ""

                ' UserID_Edit
                Agents.UserID_Edit.LinkCustomAttributes = ""
                Agents.UserID_Edit.HrefValue = ""
                Agents.UserID_Edit.TooltipValue = ""

                ' Date_Edit
                Agents.Date_Edit.LinkCustomAttributes = ""
                Agents.Date_Edit.HrefValue = ""
                Agents.Date_Edit.TooltipValue = ""
            End If

            ' Call Row Rendered event
            If Agents.RowType <> EW_ROWTYPE_AGGREGATEINIT Then
                Agents.Row_Rendered()
            End If
        End Sub

        ''' <summary>
        ''' Created empty in the constructor and filled by SetupExportOptions during Page_Init.
        ''' </summary>
        Public ExportOptions As cListOptions ' Export options

        ' Set up export options
        Sub SetupExportOptions()
            ' Each option is keyed by export type and holds a ready-made anchor. Only "print" is
            ' made visible here; the others are added but hidden.
            Dim oListOpt As cListOption

            ' Printer friendly
            oListOpt = ExportOptions.Add("print")
            oListOpt.Body = "<a href=""" & ExportPrintUrl & """>" & Language.Phrase("PrinterFriendly") & "</a>"
            oListOpt.Visible = True

            ' Export to Excel
            oListOpt = ExportOptions.Add("excel")
            oListOpt.Body = "<a href=""" & ExportExcelUrl & """>" & Language.Phrase("ExportToExcel") & "</a>"
            oListOpt.Visible = False

            ' Export to Word
            oListOpt = ExportOptions.Add("word")
            oListOpt.Body = "<a href=""" & ExportWordUrl & """>" & Language.Phrase("ExportToWord") & "</a>"
            oListOpt.Visible = False

            ' Export to Html
            oListOpt = ExportOptions.Add("html")
            oListOpt.Body = "<a href=""" & ExportHtmlUrl & """>" & Language.Phrase("ExportToHtml") & "</a>"
            oListOpt.Visible = False

            ' Export to Xml
            oListOpt = ExportOptions.Add("xml")
            oListOpt.Body = "<a href=""" & ExportXmlUrl & """>" & Language.Phrase("ExportToXml") & "</a>"
            oListOpt.Visible = False

            ' Export to Csv
            oListOpt = ExportOptions.Add("csv")
            oListOpt.Body = "<a href=""" & ExportCsvUrl & """>" & Language.Phrase("ExportToCsv") & "</a>"
            oListOpt.Visible = False

            ' Export to Pdf
            oListOpt = ExportOptions.Add("pdf")
            oListOpt.Body = "<a href=""" & ExportPdfUrl & """>" & Language.Phrase("ExportToPDF") & "</a>"
            oListOpt.Visible = False

            ' Export to Email
            oListOpt = ExportOptions.Add("email")
            ' The email option calls a client-side dialog function. Its key argument is RecKey
            ' serialized by ew_ArrayToJsonAttr, so the dialog targets the record being viewed, and
            ' "sel:false" is passed along with it.
            oListOpt.Body = "<a name=""emf_Agents"" id=""emf_Agents"" href=""javascript:void(0)"" onclick=""ew_EmailDialogShow({lnk:'emf_Agents',hdr:ewLanguage.Phrase('ExportToEmail'),key:"
            oListOpt.Body = oListOpt.Body & ew_ArrayToJsonAttr(RecKey)
            oListOpt.Body = oListOpt.Body & ",sel:false})"">" & Language.Phrase("ExportToEmail") & "</a>"
            oListOpt.Visible = False

            ' Hide all options
            If ew_NotEmpty(Agents.Export) Then
                ExportOptions.HideAllOptions()
            End If
        End Sub

        Public Pager As Object

        ' Export PDF
        Sub ExportPDF(html As String)
            ' Temporary images are deleted and a fixed notice is written. ew_End then ends the
            ' response, so nothing after this call runs.
            ew_DeleteTmpImages()
            ew_Write("Missing PDF Export extension.")
            ew_End()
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

        ' Message Showing event
        ' type = ""|"success"|"failure"
        Sub Message_Showing(ByRef msg As String, type As String)
        End Sub

        ' Page Data Rendering event
        Sub Page_DataRendering(ByRef header As String)
        End Sub

        ' Page Data Rendered event
        Sub Page_DataRendered(ByRef footer As String)
        End Sub
    End Class
End Class
