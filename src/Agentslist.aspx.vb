' Serves the Agents list page: Page_Load creates the nested cAgents_list object, makes it the
' current page, runs Page_Init and then Page_Main, and Page_Unload disposes it. Page_Init checks
' login and list permission, reads export parameters and builds the row and export options.
' Page_Main then works out records per page, sort order and the list filter, keeping them in
' session through the shared Agents table object. LoadRecordset sets TotalRecs, which
' SetUpStartRec needs to snap the start record to a page boundary. RenderRow turns each loaded
' row's current values into display values, looking up country and user names, and sets the link
' URLs that RenderListOptions writes into each row.
Partial Class Agentslist
    Inherits AspNetMaker9_Travel_System_Centralized

    ''' <summary>
    ''' Page object for this request; Page_Load assigns it and Page_Unload disposes it only when it
    ''' was created.
    ''' </summary>
    Public Agents_list As cAgents_list

    ' Page Load
    Protected Sub Page_Load(ByVal sender As Object, ByVal e As System.EventArgs)
        ' The constructor must run first because it creates the Agents, Users and language objects
        ' that Page_Init and Page_Main use.
        Agents_list = New cAgents_list(Me)
        CurrentPage = Agents_list
        Agents_list.Page_Init()
        ' Buffering keeps written output on the server, so Page_Terminate can clear it before
        ' redirecting to the login page.
        Response.Buffer = True
        ew_Header(False)
        Agents_list.Page_Main()
    End Sub

    ' Page Unload
    Protected Sub Page_Unload(ByVal sender As Object, ByVal e As System.EventArgs)
        ' Dispose calls Page_Terminate with an empty URL, which closes the connection and table
        ' objects without redirecting.
        If Agents_list IsNot Nothing Then Agents_list.Dispose()
    End Sub

    ' 
    '  Page class
    ' 
    Class cAgents_list
        Inherits AspNetMakerPage
        Implements IDisposable

        ''' <summary>
        ''' Scratch fields. RenderRow reuses sFilterWrk, sSqlWrk, sWhereWrk and drWrk for each
        ''' lookup query, so each value holds only until the next lookup overwrites it.
        ''' </summary>
        Private RsWrk As ArrayList
        Private drWrk As System.Data.Common.DbDataReader
        Private sSqlWrk As String
        Private sWhereWrk As String
        Private sFilterWrk As String
        Private arwrk() As String
        Private alwrk As ArrayList
        Private odwrk As System.Collections.Specialized.OrderedDictionary
        Private armultiwrk() As String
        ''' <summary>
        ''' The export and grid URLs are filled in by the constructor. ViewUrl, EditUrl, CopyUrl and
        ''' DeleteUrl are refreshed for each row by RenderRow.
        ''' </summary>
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
        ''' DisplayRecs is the page size, with -1 meaning all records. StartRec is the 1-based
        ''' number of the first record on the page.
        ''' </summary>
        Public DisplayRecs As Integer
        Public StartRec As Integer
        Public StopRec As Integer
        ''' <summary>
        ''' TotalRecs is -1 while the count is unknown; LoadRecordset sets it.
        ''' </summary>
        Public TotalRecs As Integer
        ''' <summary>
        ''' Page_Main sets this to 10 on every request.
        ''' </summary>
        Public RecRange As Integer
        Public SearchWhere As String
        Public RecCnt As Integer
        Public EditRowCnt As Integer
        Public RowCnt As Integer
        Public RowIndex As Object
        Public KeyCount As Integer = 0
        Public RowAction As String = ""
        Public RowOldKey As String = ""
        Public RecPerRow As Integer
        Public ColCnt As Integer
        ''' <summary>
        ''' Page_Main resets both filters to empty, and DbDetailFilter is ANDed into the list
        ''' filter.
        ''' </summary>
        Public DbMasterFilter As String
        Public DbDetailFilter As String
        Public MasterRecordExists As Boolean
        ''' <summary>
        ''' ListOptions holds the per-row view, edit and delete links. ExportOptions holds the
        ''' export links and is drawn in span tags separated by two non-breaking spaces.
        ''' </summary>
        Public ListOptions As cListOptions
        Public ExportOptions As cListOptions
        Public MultiSelectKey As String
        Public RestoreSearch As Boolean
        Public x__Priv As Integer
        Public Recordset As SqlClient.SqlDataReader
        ''' <summary>
        ''' LoadOldRecord fills this with the row found for the current key, or sets it to Nothing
        ''' when there is no key.
        ''' </summary>
        Public OldRecordset As SqlClient.SqlDataReader
        Public Pager As Object

#Region "Shared"

        ' Message
        Public Property Message() As String
            Get
                ' Returns whatever general message is in session; ShowMessage empties it after
                ' writing it.
                Return ew_Session("Travel_System_Centralized_Message")
            End Get
            Set(ByVal v As String)
                ' The setter hands the text already in session and the new value to ew_AddMessage,
                ' then stores msg back. Several sets in one request therefore build on the stored
                ' text instead of replacing it outright.
                Dim msg As String = Convert.ToString(ew_Session("Travel_System_Centralized_Message"))
                ew_AddMessage(msg, v)
                ew_Session("Travel_System_Centralized_Message") = msg
            End Set
        End Property

        ' Message Failure
        Public Property FailureMessage() As String
            Get
                Return ew_Session("Travel_System_Centralized_Failure_Message")
            End Get
            Set(ByVal v As String)
                ' Works the same way as Message, but under the failure session key.
                Dim msg As String = Convert.ToString(ew_Session("Travel_System_Centralized_Failure_Message"))
                ew_AddMessage(msg, v)
                ew_Session("Travel_System_Centralized_Failure_Message") = msg
            End Set
        End Property

        ' Message success
        Public Property SuccessMessage() As String
            Get
                Return ew_Session("Travel_System_Centralized_Success_Message")
            End Get
            Set(ByVal v As String)
                ' Works the same way as Message, but under the success session key.
                Dim msg As String = Convert.ToString(ew_Session("Travel_System_Centralized_Success_Message"))
                ew_AddMessage(msg, v)
                ew_Session("Travel_System_Centralized_Success_Message") = msg
            End Set
        End Property

        ' Show message
        Public Sub ShowMessage()
            ' Writes the general message, then success, then failure. Each goes through the
            ' Message_Showing hook, which may rewrite it, and each is written and cleared from
            ' session only if not empty, so a message shows once.
            Dim sErrorMessage As String
            Dim sMessage As String = Message()
            Message_Showing(sMessage, "")
            If ew_NotEmpty(sMessage) Then ' Message in Session, display
                ew_Write("<p class=""ewMessage"">" & sMessage & "</p>")
                ew_Session("Travel_System_Centralized_Message") = "" ' Clear message in Session
            End If
            Dim sSuccessMessage As String = SuccessMessage()
            Message_Showing(sSuccessMessage, "success")
            If ew_NotEmpty(sSuccessMessage) Then ' Message in Session, display
                ew_Write("<p class=""ewSuccessMessage"">" & sSuccessMessage & "</p>")
                ew_Session("Travel_System_Centralized_Success_Message") = "" ' Clear message in Session
            End If
            sErrorMessage = FailureMessage()
            Message_Showing(sErrorMessage, "failure")
            If ew_NotEmpty(sErrorMessage) Then ' Message in Session, display
                ew_Write("<p class=""ewErrorMessage"">" & sErrorMessage & "</p>")
                ew_Session("Travel_System_Centralized_Failure_Message") = "" ' Clear message in Session
            End If
        End Sub

#If 0 Then
''' <summary>
''' Page URL
''' </summary>
#End If
        Public ReadOnly Property PageUrl() As String
            Get
                ' The URL always ends in "?" or "&", so callers can append "name=value" directly,
                ' as the constructor does with "export=print".
                Dim psUrl As String = ew_CurrentPage() & "?"
                If Agents.UseTokenInUrl Then psUrl = psUrl & "t=" & Agents.TableVar & "&" ' Add page token
                Return psUrl
            End Get
        End Property

#If 0 Then
''' <summary>
''' Show Page Header
''' </summary>
#End If
        ''' <summary>
        ''' The Page_DataRendering hook may replace the header text; nothing is written if the
        ''' result is empty.
        ''' </summary>
        Public Sub ShowPageHeader()
            Dim sHeader As String = PageHeader
            Page_DataRendering(sHeader)
            If ew_NotEmpty(sHeader) Then ' Header exists, display
                ew_Write("<p class=""aspnetmaker"">" & sHeader & "</p>")
            End If
        End Sub

#If 0 Then
''' <summary>
''' Show Page Footer
''' </summary>
#End If
        ''' <summary>
        ''' The Page_DataRendered hook may replace the footer text; nothing is written if the result
        ''' is empty.
        ''' </summary>
        Public Sub ShowPageFooter()
            Dim sFooter As String = PageFooter
            Page_DataRendered(sFooter)
            If ew_NotEmpty(sFooter) Then ' Footer exists, display
                ew_Write("<p class=""aspnetmaker"">" & sFooter & "</p>")
            End If
        End Sub

#If 0 Then
''' <summary>
''' Check if Page request
''' </summary>
''' <returns></returns>
#End If
        Function IsPageRequest() As Boolean
            ' With URL tokens on, the request belongs to this page only when a "t" value equals
            ' Agents.TableVar. The ew_Get value is checked after the form value and so overrides
            ' it; with no "t" at all the result is False. Without tokens every request counts.
            If Agents.UseTokenInUrl Then
                Dim bPageRequest As Boolean = False
                If Not ObjForm Is Nothing Then bPageRequest = (Agents.TableVar = ObjForm.GetValue("t"))
                If ew_Get("t") <> "" Then bPageRequest = (Agents.TableVar = ew_Get("t"))
                Return bPageRequest
            Else
                Return True
            End If
        End Function

        ' Page Object properties
        Public Shadows ReadOnly Property AspNetPage() As Agentslist
            Get
                ' Casts the stored parent page back to the concrete Agentslist type.
                Return CType(m_ParentPage, Agentslist)
            End Get
        End Property

        ' Table object
        Public Shadows Property Agents() As cAgents
            Get
                ' The table object lives on the parent page, so this page object and the parent
                ' share one Agents instance.
                Return ParentPage.Agents
            End Get
            Set(ByVal Value As cAgents)
                ParentPage.Agents = Value
            End Set
        End Property

        ' Table object
        Public Shadows Property Users() As cUsers
            Get
                ' Users is shared with the parent page in the same way.
                Return ParentPage.Users
            End Get
            Set(ByVal Value As cUsers)
                ParentPage.Users = Value
            End Set
        End Property

#End Region

#Region "Page class constructor"

        ' Page class constructor
        Public Sub New(ByRef APage As AspNetMaker9_Travel_System_Centralized)
            ' Records the page identity before any table object is touched, since the base class
            ' fields set here are what the rest of the page reads.
            m_ParentPage = APage
            m_Page = Me
            m_PageID = "list" ' Page ID
            m_PageObjName = "Agents_list" ' Page object name
            m_PageObjTypeName = "cAgents_list"

            ' Language object
            If (Language Is Nothing) Then Language = New cLanguage(Me)

            ' Table object (Agents)
            If (Agents Is Nothing) Then Agents = New cAgents(Me)

            ' Table object (Users)
            If (Users Is Nothing) Then Users = New cUsers(Me)

            ' Initialize
            m_TableName = "Agents" ' Table name
            ' Both references point at the same Agents object used for the whole request.
            m_Table = Agents ' Save table object reference
            CurrentTable = Agents ' Save table reference to current page

            ' Export URLs
            ExportPrintUrl = PageUrl & "export=print"
            ExportExcelUrl = PageUrl & "export=excel"
            ExportWordUrl = PageUrl & "export=word"
            ExportHtmlUrl = PageUrl & "export=html"
            ExportXmlUrl = PageUrl & "export=xml"
            ExportCsvUrl = PageUrl & "export=csv"
            ExportPdfUrl = PageUrl & "export=pdf"

            ' Page URLs
            AddUrl = "Agentsadd.aspx"
            InlineAddUrl = PageUrl & "a=add"
            GridAddUrl = PageUrl & "a=gridadd"
            GridEditUrl = PageUrl & "a=gridedit"
            MultiDeleteUrl = "Agentsdelete.aspx"
            MultiUpdateUrl = "Agentsupdate.aspx"

            ' Initialize
            If Conn Is Nothing Then Conn = New cConnection

            ' List options
            ListOptions = New cListOptions

            ' Export options
            ExportOptions = New cListOptions
            ' Only the export options get these display settings; ListOptions keeps its defaults.
            ExportOptions.Tag = "span"
            ExportOptions.Separator = "&nbsp;&nbsp;"
        End Sub

#End Region

#Region "Page Init"

        Public Sub Page_Init()

            ' Security
            Security = New cAdvancedSecurity(Me)
            ' An auto-login is tried first. If the user is still not logged in, the current URL is
            ' saved and the user is sent to login.aspx.
            If (Not Security.IsLoggedIn()) Then Security.AutoLogin()
            If (Not Security.IsLoggedIn()) Then
                Security.SaveLastUrl()
                Page_Terminate("login.aspx")
            End If
            ' Permissions for this table load between their two hooks. Login is then checked
            ' again, followed by list permission; failing either saves the URL and redirects to
            ' login.aspx.
            Security.TablePermission_Loading()
            Security.LoadCurrentUserLevel(TableName)
            Security.TablePermission_Loaded()
            If (Not Security.IsLoggedIn()) Then
                Security.SaveLastUrl()
                Page_Terminate("login.aspx")
            End If
            If (Not Security.CanList) Then
                Security.SaveLastUrl()
                Page_Terminate("login.aspx") ' Return to login page
            End If
            ' The user ID is loaded only for a logged-in user, between the two hooks.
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
            ' Copied into globals so the page header can see the export mode and use the table's
            ' variable name as the file name.
            gsExport = Agents.Export ' Get export parameter, used in header
            gsExportFile = Agents.TableVar ' Get export file, used in header
            Dim sCharset As String = IIf(ew_NotEmpty("utf-8"), ";charset=utf-8", "")

            ' Get grid add count value (must be called before CurrentAction)
            Dim nGridAddCnt As Integer = ew_ConvertToInt(ew_Get("gridaddcnt"))
            ' Only a positive count replaces GridAddRowCount; zero or less leaves the table's
            ' setting unchanged.
            If nGridAddCnt > 0 Then Agents.GridAddRowCount = nGridAddCnt

            ' Set up list options
            SetupListOptions()

            ' Setup export options
            SetupExportOptions()
            ParentPage.Page_Loading()

            ' Page Load event
            Page_Load()
        End Sub

#End Region

#Region "Page Unload"

        ' Page Unload
        Public Overloads Sub Dispose() Implements System.IDisposable.Dispose
            ' An empty URL means Page_Terminate cleans up without redirecting.
            Page_Terminate("")
        End Sub

#If 0 Then
''' <summary>
''' Page Terminate
''' </summary>
''' <param name="url"></param>
#End If
        ''' <summary>
        ''' The order matters. The unload hooks run first, then Page_Redirecting may change url,
        ''' then the connection and both table objects are disposed, and only then does the redirect
        ''' happen, so nothing is left open when the response ends.
        ''' </summary>
        Public Sub Page_Terminate(ByVal url As String)

            ' Page Unload event
            Page_Unload()
            ParentPage.Page_Unloaded()

            ' Page Redirecting event
            Page_Redirecting(url)

            ' Close connection
            Conn.Dispose()

            ' Clean up table object
            Agents.Dispose()

            ' Clean up user object
            Users.Dispose()

            ' Go to URL if specified
            If ew_NotEmpty(url) Then
                ' Clearing the buffer drops anything already written, so the redirect response
                ' carries no page content.
                System.Web.HttpContext.Current.Response.Clear()
                System.Web.HttpContext.Current.Response.Redirect(url)
            End If
        End Sub

#End Region

        '
        ' Page main
        '
        Sub Page_Main()
            ' Defaults for a request that has not yet supplied any paging settings.
            DisplayRecs = 20
            RecRange = 10
            RecCnt = 0
            Dim sFilter As String
            Dim sSrchAdvanced As String = ""
            Dim sSrchBasic As String = ""
            sFilter = ""
            DbMasterFilter = "" ' Init master filter
            DbDetailFilter = "" ' Init detail filter
            ' Paging, reset, option hiding and sort changes are applied only for requests that
            ' belong to this page. Other requests use the settings already stored in session.
            If IsPageRequest() Then ' Validate request

                ' Set up records per page
                SetUpDisplayRecs()

                ' Handle reset command
                ResetCmd()

                ' Hide list options
                If ew_NotEmpty(Agents.Export) OrElse (Agents.CurrentAction = "gridadd") OrElse (Agents.CurrentAction = "gridedit") Then
                    ListOptions.HideAllOptions()
                    ExportOptions.HideAllOptions()
                End If

                ' Set up sorting
                SetUpSortOrder()
            End If

            ' Restore display records
            If Agents.RecordsPerPage = -1 OrElse Agents.RecordsPerPage > 0 Then
                DisplayRecs = Agents.RecordsPerPage ' Restore from Session
            Else
                DisplayRecs = 20 ' Load default
            End If

            ' Load Sorting Order
            LoadSortOrder()

            ' Build filter
            sFilter = ""
            ' "(0=1)" is true for no row, so a user who cannot list gets an empty result even if
            ' other filters are added.
            If Not Security.CanList Then
                sFilter = "(0=1)" ' Filter all records
            End If
            ew_AddFilter(sFilter, DbDetailFilter)
            ew_AddFilter(sFilter, SearchWhere)

            ' Set up filter in Session
            Agents.SessionWhere = sFilter
            Agents.CurrentFilter = ""
        End Sub

#If 0 Then
''' <summary>
''' Sets Records Per Page and StartRec variables
''' </summary>
#End If
        Sub SetUpDisplayRecs()
            ' Examples: RecPerPage=50 gives 50, "all" gives -1, and "abc" gives 20. Any value,
            ' valid or not, is saved and sends the list back to record 1.
            Dim sWrk As String = ew_Get("RecPerPage")
            If sWrk <> "" Then
                If IsNumeric(sWrk) Then
                    DisplayRecs = ew_ConvertToInt(sWrk)
                Else
                    If ew_SameText(sWrk, "all") Then ' Display all records
                        DisplayRecs = -1
                    Else
                        DisplayRecs = 20 ' Non-numeric, load default
                    End If
                End If

                Agents.RecordsPerPage = DisplayRecs ' Save to Session
                StartRec = 1 ' Reset start record counter
                Agents.StartRecordNumber = StartRec
            End If
        End Sub

        ' Set up sort parameters
        Sub SetUpSortOrder()

            ' Check for "order" parameter
            If ew_Get("order") <> "" Then
                ' Only the listed fields take part in sorting; Fax, Email and the other columns
                ' are never sorted from here.
                Agents.CurrentOrder = ew_Get("order")
                Agents.CurrentOrderType = ew_Get("ordertype")
                Agents.UpdateSort(Agents.AgentID) ' Field AgentID
                Agents.UpdateSort(Agents.AgentName_Unused) ' Field AgentName_Unused
                Agents.UpdateSort(Agents.CountryID) ' Field CountryID
                Agents.UpdateSort(Agents.Phone) ' Field Phone
                Agents.UpdateSort(Agents.HotLine) ' Field HotLine
                Agents.UpdateSort(Agents.Show) ' Field Show
                ' A new sort starts again from the first record.
                Agents.StartRecordNumber = 1 ' Reset start position
            End If
        End Sub

        ' Load sort order parameters
        Sub LoadSortOrder()
            ' If session has no ORDER BY, the table's SqlOrderBy is copied into session. The local
            ' value is not used further.
            Dim sOrderBy As String = Agents.SessionOrderBy ' Get ORDER BY from Session
            If sOrderBy = "" Then
                If Agents.SqlOrderBy <> "" Then
                    sOrderBy = Agents.SqlOrderBy
                    Agents.SessionOrderBy = sOrderBy
                End If
            End If
        End Sub

#If 0 Then
''' <summary>
''' Reset command
''' - cmd=resetsort (Reset sort parameters)
''' </summary>
#End If
        Sub ResetCmd()

            ' Check if reset command
            If ew_Get("cmd") <> "" Then
                ' Any non-empty cmd sends the list back to record 1. Only "resetsort" also clears
                ' the session ORDER BY and each sortable field's sort state.
                Dim sCmd As String = ew_Get("cmd")
                If ew_SameText(sCmd, "resetsort") Then
                    Dim sOrderBy As String = ""
                    Agents.SessionOrderBy = sOrderBy
                    Agents.AgentID.Sort = ""
                    Agents.AgentName_Unused.Sort = ""
                    Agents.CountryID.Sort = ""
                    Agents.Phone.Sort = ""
                    Agents.HotLine.Sort = ""
                    Agents.Show.Sort = ""
                End If
                StartRec = 1 ' Reset start record counter
                Agents.StartRecordNumber = StartRec
            End If
        End Sub

#If 0 Then
''' <summary>
''' Set up list options
''' </summary>
#End If
        ''' <summary>
        ''' The three row links are visible according to the user's permissions and placed on the
        ''' right side. Custom options are added afterwards by ListOptions_Load.
        ''' </summary>
        Sub SetupListOptions()
            Dim item As cListOption

            ' Add "view"
            item = ListOptions.Add("view")
            item.CssStyle = "white-space: nowrap;"
            item.Visible = Security.CanView
            item.OnLeft = False

            ' Add "edit"
            item = ListOptions.Add("edit")
            item.CssStyle = "white-space: nowrap;"
            item.Visible = Security.CanEdit
            item.OnLeft = False

            ' Add "delete"
            item = ListOptions.Add("delete")
            item.CssStyle = "white-space: nowrap;"
            item.Visible = Security.CanDelete
            item.OnLeft = False

            ' Set up custom list options
            ListOptions_Load()
        End Sub

#If 0 Then			
''' <summary>
''' Render list options
''' </summary>
#End If
        Sub RenderListOptions()
            ' Runs for each row after RenderRow has set ViewUrl, EditUrl and DeleteUrl, which the
            ' links below embed.
            ListOptions.LoadDefault()

            ' Set up row action columns
            Dim item As cListOption

            ' "view"
            If Security.CanView AndAlso ListOptions.GetItem("view").Visible Then
                item = ListOptions.GetItem("view")
                item.Body = "<a class=""ewRowLink"" href=""" & ViewUrl & """>" & Language.Phrase("ViewLink") & "</a>"
            End If

            ' "edit"
            If Security.CanEdit AndAlso ListOptions.GetItem("edit").Visible Then
                item = ListOptions.GetItem("edit")
                item.Body = "<a class=""ewRowLink"" href=""" & EditUrl & """>" & Language.Phrase("EditLink") & "</a>"
            End If

            ' "delete"
            If Security.CanDelete AndAlso ListOptions.GetItem("delete").Visible Then
                item = ListOptions.GetItem("delete")
                item.Body = "<a class=""ewRowLink"" href=""" & DeleteUrl & """>" & Language.Phrase("DeleteLink") & "</a>"
            End If

            ' Render list options (ext codes)
            RenderListOptionsExt()

            ' Set up custom list options
            ListOptions_Rendered()
        End Sub

#If 0 Then
''' <summary>
''' Setup list options (extension code)
''' </summary>
#End If
        ''' <summary>
        ''' Empty extension point, called before ListOptions_Rendered.
        ''' </summary>
        Sub RenderListOptionsExt()
        End Sub

#If 0 Then
''' <summary>
''' Set Up Starting Record parameters based on Pager Navigation
''' </summary>
#End If
        ''' <summary>
        ''' Needs TotalRecs from LoadRecordset. With DisplayRecs=20 and TotalRecs=45, pageno=5 gives
        ''' 81, which is clamped to the last page start ((44\20)*20+1 = 41). A start of 27 snaps to
        ''' 21, a start of 100 moves to 41, and a start of 0 becomes 1.
        ''' </summary>
        Sub SetUpStartRec()

            ' Exit if DisplayRecs = 0
            If DisplayRecs = 0 Then
                ' A page size of 0 would make the modulo and integer division below fail, so it
                ' returns first.
                Exit Sub
            End If
            If IsPageRequest() Then ' Validate request
                If ew_Get("start") <> "" AndAlso IsNumeric(ew_Get("start")) Then
                    StartRec = ew_ConvertToInt(ew_Get("start"))
                    Agents.StartRecordNumber = StartRec
                ElseIf ew_Get("pageno") <> "" AndAlso IsNumeric(ew_Get("pageno")) Then
                    Dim nPageNo As Integer = ew_ConvertToInt(ew_Get("pageno"))
                    StartRec = (nPageNo - 1) * DisplayRecs + 1
                    If StartRec <= 0 Then
                        StartRec = 1
                    ElseIf StartRec >= ((TotalRecs - 1) \ DisplayRecs) * DisplayRecs + 1 Then
                        StartRec = ((TotalRecs - 1) \ DisplayRecs) * DisplayRecs + 1
                    End If
                    Agents.StartRecordNumber = StartRec
                End If
            End If
            ' The start value always comes back from session, so earlier pages are remembered when
            ' no "start" or "pageno" is given.
            StartRec = Agents.StartRecordNumber

            ' Check if correct start record counter
            If StartRec <= 0 Then ' Avoid invalid start record counter
                StartRec = 1 ' Reset start record counter
                Agents.StartRecordNumber = StartRec
            ElseIf StartRec > TotalRecs Then ' Avoid starting record > total records
                ' With TotalRecs=0, StartRec 1 is greater than 0, and (-1\20) truncates to 0, so
                ' the result stays 1.
                StartRec = ((TotalRecs - 1) \ DisplayRecs) * DisplayRecs + 1 ' Point to last page first record
                Agents.StartRecordNumber = StartRec
            ElseIf (StartRec - 1) Mod DisplayRecs <> 0 Then
                StartRec = ((StartRec - 1) \ DisplayRecs) * DisplayRecs + 1 ' Point to page boundary
                Agents.StartRecordNumber = StartRec
            End If
        End Sub

#If 0 Then
''' <summary>
''' Load recordset
''' </summary>
''' <returns></returns>
#End If
        ''' <summary>
        ''' The Recordset_Selecting hook may rewrite the filter before the list SQL is built.
        ''' </summary>
        Function LoadRecordset() As SqlClient.SqlDataReader

            ' Call Recordset Selecting event
            Dim sFilter As String = Agents.CurrentFilter
            Agents.Recordset_Selecting(sFilter)
            Agents.CurrentFilter = sFilter

            ' Load list page SQL
            Dim sSql As String = Agents.ListSQL

            ' Load recordset
            TotalRecs = -1 ' Unknown
            ' The count comes from a separate COUNT query; if it throws, TotalRecs stays -1 and is
            ' counted below instead.
            Try
                Dim sCntSql As String = Agents.SelectCountSQL
                If EW_DEBUG_ENABLED Then ew_SetDebugMsg(sCntSql)
                TotalRecs = Conn.ExecuteScalar(sCntSql)
            Catch
                TotalRecs = -1
            End Try
            Dim drRs As SqlClient.SqlDataReader = Conn.GetDataReader(sSql)

            ' Get current total records by reading recordset
            If TotalRecs < 0 Then
                If Not drRs Is Nothing AndAlso drRs.HasRows Then
                    TotalRecs = 0
                    While drRs.Read()
                        TotalRecs += 1
                    End While
                    drRs.Close()

                    ' Reopen recordset
                    drRs = Conn.GetDataReader(sSql)
                End If
            End If

            ' Call Recordset Selected event
            Agents.Recordset_Selected(drRs)
            Return drRs
        End Function

#If 0 Then
''' <summary>
''' Load row based on key values
''' </summary>
''' <returns></returns>
#End If
        ''' <summary>
        ''' Loads the row chosen by KeyFilter, which the Row_Selecting hook may change. Returns
        ''' False when no row matches or the query fails.
        ''' </summary>
        Function LoadRow() As Boolean

            ' Call Row Selecting event
            Dim sFilter As String = Agents.KeyFilter
            Agents.Row_Selecting(sFilter)
            Agents.CurrentFilter = sFilter

            ' Load SQL based on filter
            Dim sSql As String = Agents.SQL
            Dim drRow As SqlClient.SqlDataReader = Nothing
            Try
                drRow = Conn.GetTempDataReader(sSql)
                If Not drRow.Read() Then
                    LoadRow = False
                Else
                    LoadRowValues(drRow)
                    LoadRow = True
                End If
            Catch
                ' In debug mode the error is re-thrown; otherwise it becomes a False result.
                ' Finally closes the temporary reader in every case.
                If EW_DEBUG_ENABLED Then Throw
                LoadRow = False
            Finally
                Conn.CloseTempDataReader()
            End Try
        End Function

#If 0 Then
''' <summary>
''' Load row values from recordset
''' </summary>
''' <param name="dr"></param>
#End If
        ''' <summary>
        ''' The Row_Selected hook sees the row before its values are copied onto the fields.
        ''' </summary>
        Sub LoadRowValues(ByRef dr As SqlClient.SqlDataReader)
            If dr Is Nothing Then Exit Sub

            ' Call Row Selected event
            Dim row As System.Collections.Specialized.OrderedDictionary = Conn.GetRow(dr)
            Agents.Row_Selected(row)
            Agents.AgentID.DbValue = row("AgentID")
            Agents.AgentName_Unused.DbValue = row("AgentName_Unused")
            Agents.CountryID.DbValue = row("CountryID")
            Agents.Phone.DbValue = row("Phone")
            Agents.Fax.DbValue = row("Fax")
            ' The Email column is stored on the field named zEmail.
            Agents.zEmail.DbValue = row("Email")
            Agents.WebSite.DbValue = row("WebSite")
            Agents.HotLine.DbValue = row("HotLine")
            Agents.SenderEmail.DbValue = row("SenderEmail")
            Agents.SenderName.DbValue = row("SenderName")
            Agents.BCC.DbValue = row("BCC")
            Agents.GoogleMap.DbValue = row("GoogleMap")
            ' Show is normalized to "1" or "0", which RenderRow compares against.
            Agents.Show.DbValue = IIf(ew_ConvertToBool(row("Show")), "1", "0")
            Agents.UserID_Add.DbValue = row("UserID_Add")
            Agents.Date_Add.DbValue = row("Date_Add")
            Agents.UserID_Edit.DbValue = row("UserID_Edit")
            Agents.Date_Edit.DbValue = row("Date_Edit")
        End Sub

#If 0 Then
''' <summary>
''' Load old record
''' </summary>
''' <returns></returns>
#End If
        ''' <summary>
        ''' Returns False only when the AgentID key is empty. With a key, it also returns True when
        ''' no row was read.
        ''' </summary>
        Function LoadOldRecord() As Boolean
            Dim bValidKey As Boolean = True

            ' Set up key values
            If ew_NotEmpty(Agents.GetKey("AgentID")) Then
                Agents.AgentID.CurrentValue = Agents.GetKey("AgentID") ' AgentID
            Else
                bValidKey = False
            End If

            ' Load row based on key values
            If bValidKey Then
                Agents.CurrentFilter = Agents.KeyFilter

                ' Load SQL based on filter
                Dim sSql As String = Agents.SQL
                OldRecordset = Conn.GetTempDataReader(sSql)
                If Not OldRecordset Is Nothing AndAlso OldRecordset.Read() Then
                    LoadRowValues(OldRecordset) ' Load row values
                    Return True
                End If
            Else
                OldRecordset = Nothing
            End If
            Return bValidKey
        End Function

#If 0 Then
''' <summary>
''' Render row values based on field settings
''' </summary>
#End If
        ''' <summary>
        ''' The row's URLs are copied first so RenderListOptions can use them for this same row.
        ''' </summary>
        Sub RenderRow()

            ' Initialize URLs
            ViewUrl = Agents.ViewUrl
            EditUrl = Agents.EditUrl
            InlineEditUrl = Agents.InlineEditUrl
            CopyUrl = Agents.CopyUrl
            InlineCopyUrl = Agents.InlineCopyUrl
            DeleteUrl = Agents.DeleteUrl

            ' Call Row Rendering event
            Agents.Row_Rendering()

            ' Only view rows get display values. Row_Rendered runs afterwards for every row type
            ' except aggregate init.
            If Agents.RowType = EW_ROWTYPE_VIEW Then ' View row
                ' AgentID
                Agents.AgentID.ViewValue = Agents.AgentID.CurrentValue
                Agents.AgentID.ViewCustomAttributes = ""

                ' AgentName_Unused
                Agents.AgentName_Unused.ViewValue = Agents.AgentName_Unused.CurrentValue
                Agents.AgentName_Unused.ViewCustomAttributes = ""

                ' CountryID
                If ew_NotEmpty(Agents.CountryID.CurrentValue) Then
                    sFilterWrk = "[CountryID] = " & ew_AdjustSql(Agents.CountryID.CurrentValue) & ""
                    sSqlWrk = "SELECT [Name_Unused] FROM [dbo].[Country]"
                    sWhereWrk = ""
                    sLookupTblFilter = "[IsActiveWebsite] = 1"
                    If ew_NotEmpty(sLookupTblFilter) Then
                        If sWhereWrk <> "" Then sWhereWrk &= " AND "
                        sWhereWrk = sWhereWrk & "(" & sLookupTblFilter & ")"
                    End If
                    If sFilterWrk <> "" Then
                        If sWhereWrk <> "" Then sWhereWrk &= " AND "
                        sWhereWrk = sWhereWrk & "(" & sFilterWrk & ")"
                    End If
                    If sWhereWrk <> "" Then sSqlWrk = sSqlWrk & " WHERE " & sWhereWrk
                    sSqlWrk &= " ORDER BY [Name_Unused] Asc"
                    drWrk = Conn.GetTempDataReader(sSqlWrk)
                    If drWrk.Read() Then
                        Agents.CountryID.ViewValue = drWrk("Name_Unused")
                    Else
                        ' Lookup specific
                        Agents.CountryID.ViewValue = Agents.CountryID.CurrentValue
                    End If
                    ' The temporary reader must be closed before the next lookup opens another.
                    Conn.CloseTempDataReader()
                Else
                    Agents.CountryID.ViewValue = System.DBNull.Value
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
                    Agents.Show.ViewValue = IIf(Agents.Show.FldTagCaption(1) <> "", Agents.Show.FldTagCaption(1), "Y")
                Else
                    Agents.Show.ViewValue = IIf(Agents.Show.FldTagCaption(2) <> "", Agents.Show.FldTagCaption(2), "N")
                End If
                Agents.Show.ViewCustomAttributes = ""

                ' UserID_Add
                If ew_NotEmpty(Agents.UserID_Add.CurrentValue) Then
                    sFilterWrk = "[UserID] = " & ew_AdjustSql(Agents.UserID_Add.CurrentValue) & ""
                    sSqlWrk = "SELECT [FullName] FROM [dbo].[Users]"
                    sWhereWrk = ""
                    If sFilterWrk <> "" Then
                        If sWhereWrk <> "" Then sWhereWrk &= " AND "
                        sWhereWrk = sWhereWrk & "(" & sFilterWrk & ")"
                    End If
                    If sWhereWrk <> "" Then sSqlWrk = sSqlWrk & " WHERE " & sWhereWrk
                    drWrk = Conn.GetTempDataReader(sSqlWrk)
                    If drWrk.Read() Then
                        Agents.UserID_Add.ViewValue = drWrk("FullName")
                    Else
                        ' Lookup specific
                        Agents.UserID_Add.ViewValue = Agents.UserID_Add.CurrentValue
                    End If
                    Conn.CloseTempDataReader()
                Else
                    Agents.UserID_Add.ViewValue = System.DBNull.Value
                End If
                Agents.UserID_Add.ViewCustomAttributes = ""

                ' Date_Add
                Agents.Date_Add.ViewValue = Agents.Date_Add.CurrentValue
                ' The raw date is replaced by its ew_FormatDateTime form, using format code 11.
                Agents.Date_Add.ViewValue = ew_FormatDateTime(Agents.Date_Add.ViewValue, 11)
                Agents.Date_Add.ViewCustomAttributes = ""

                ' UserID_Edit
                If ew_NotEmpty(Agents.UserID_Edit.CurrentValue) Then
                    sFilterWrk = "[UserID] = " & ew_AdjustSql(Agents.UserID_Edit.CurrentValue) & ""
                    sSqlWrk = "SELECT [FullName] FROM [dbo].[Users]"
                    sWhereWrk = ""
                    If sFilterWrk <> "" Then
                        If sWhereWrk <> "" Then sWhereWrk &= " AND "
                        sWhereWrk = sWhereWrk & "(" & sFilterWrk & ")"
                    End If
                    If sWhereWrk <> "" Then sSqlWrk = sSqlWrk & " WHERE " & sWhereWrk
                    drWrk = Conn.GetTempDataReader(sSqlWrk)
                    If drWrk.Read() Then
                        Agents.UserID_Edit.ViewValue = drWrk("FullName")
                    Else
                        ' Lookup specific
                        Agents.UserID_Edit.ViewValue = Agents.UserID_Edit.CurrentValue
                    End If
                    Conn.CloseTempDataReader()
                Else
                    Agents.UserID_Edit.ViewValue = System.DBNull.Value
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

                ' HotLine
                Agents.HotLine.LinkCustomAttributes = ""
                Agents.HotLine.HrefValue = ""
                Agents.HotLine.TooltipValue = ""

                ' Show
                Agents.Show.LinkCustomAttributes = ""
                Agents.Show.HrefValue = ""
                Agents.Show.TooltipValue = ""
            End If

            ' Call Row Rendered event
            If Agents.RowType <> EW_ROWTYPE_AGGREGATEINIT Then
                Agents.Row_Rendered()
            End If
        End Sub

#If 0 Then
''' <summary>
''' Set up export options
''' </summary>
#End If
        ''' <summary>
        ''' Only the printer-friendly link is visible. The other formats, and the email dialog link,
        ''' are built but hidden.
        ''' </summary>
        Sub SetupExportOptions()

            ' Printer friendly
            Dim item As cListOption = ExportOptions.Add("print")
            item.Body = "<a href=""" & ExportPrintUrl & """>" & Language.Phrase("PrinterFriendly") & "</a>"
            item.Visible = True

            ' Export to Excel
            item = ExportOptions.Add("excel")
            item.Body = "<a href=""" & ExportExcelUrl & """>" & Language.Phrase("ExportToExcel") & "</a>"
            item.Visible = False

            ' Export to Word
            item = ExportOptions.Add("word")
            item.Body = "<a href=""" & ExportWordUrl & """>" & Language.Phrase("ExportToWord") & "</a>"
            item.Visible = False

            ' Export to Html
            item = ExportOptions.Add("html")
            item.Body = "<a href=""" & ExportHtmlUrl & """>" & Language.Phrase("ExportToHtml") & "</a>"
            item.Visible = False

            ' Export to Xml
            item = ExportOptions.Add("xml")
            item.Body = "<a href=""" & ExportXmlUrl & """>" & Language.Phrase("ExportToXml") & "</a>"
            item.Visible = False

            ' Export to Csv
            item = ExportOptions.Add("csv")
            item.Body = "<a href=""" & ExportCsvUrl & """>" & Language.Phrase("ExportToCsv") & "</a>"
            item.Visible = False

            ' Export to Pdf
            item = ExportOptions.Add("pdf")
            item.Body = "<a href=""" & ExportPdfUrl & """>" & Language.Phrase("ExportToPDF") & "</a>"
            item.Visible = False

            ' Export to Email
            item = ExportOptions.Add("email")
            item.Body = "<a name=""emf_Agents"" id=""emf_Agents"" href=""javascript:void(0)"" " & _
                "onclick=""ew_EmailDialogShow({lnk:'emf_Agents',hdr:ewLanguage.Phrase('ExportToEmail'),f:ew_GetForm('fAgentslist'),sel:false})"">" & Language.Phrase("ExportToEmail") & "</a>"
            item.Visible = False

            ' Hide options for export/custom view
            If ew_NotEmpty(Agents.Export) OrElse ew_NotEmpty(Agents.CurrentAction) Then
                ExportOptions.HideAllOptions()
            End If
        End Sub

#If 0 Then
''' <summary>
''' Export PDF
''' </summary>
''' <param name="html"></param>
#End If
        ''' <summary>
        ''' Temporary images are removed, a notice is written, and the response is ended, so no PDF
        ''' is produced here.
        ''' </summary>
        Sub ExportPDF(ByVal html As String)

            ' Remove temporary images
            ew_DeleteTmpImages()
            ew_Write("Missing PDF Export extension.")
            ew_End()
        End Sub

        '
        '  Page Load event
        '
        Sub Page_Load()
        End Sub

        ' 
        '  Page Unload event
        '
        Sub Page_Unload()
        End Sub

#If 0 Then
''' <summary>
''' Page Redirecting event
''' </summary>
''' <param name="url"></param>
#End If
        ''' <summary>
        ''' Hook run by Page_Terminate; since url is passed by reference, Page_Terminate redirects
        ''' to whatever value it leaves.
        ''' </summary>
        Sub Page_Redirecting(ByRef url As String)
        End Sub

#If 0 Then
''' <summary>
''' Message Showing event
''' </summary>
''' <param name="msg"></param>
''' <param name="type"></param>
''' <remarks>
''' Variables available:
''' type = ""|"success"|"failure"
''' </remarks>
#End If
        ''' <summary>
        ''' Hook run three times by ShowMessage; since msg is passed by reference, a change or an
        ''' empty value here decides what is written.
        ''' </summary>
        Sub Message_Showing(ByRef msg As String, ByVal type As String)
        End Sub

#If 0 Then
''' <summary>
''' Page Data Rendering event
''' </summary>
''' <param name="header"></param>
#End If
        ''' <summary>
        ''' Hook run by ShowPageHeader with the header text passed by reference.
        ''' </summary>
        Sub Page_DataRendering(ByRef header As String)
        End Sub

#If 0 Then
''' <summary>
''' Page Data Rendered event
''' </summary>
''' <param name="footer"></param>
#End If
        ''' <summary>
        ''' Hook run by ShowPageFooter with the footer text passed by reference.
        ''' </summary>
        Sub Page_DataRendered(ByRef footer As String)
        End Sub

#If 0 Then
''' <summary>
''' Form Custom Validate event
''' </summary>
''' <remarks>
''' Return error message in CustomError
''' </remarks>
#End If
        ''' <summary>
        ''' Always passes validation, since it returns True without setting CustomError.
        ''' </summary>
        Function Form_CustomValidate(ByRef CustomError As String) As Boolean

            'Return error message in CustomError
            Return True
        End Function

#If 0 Then
''' <summary>
''' ListOptions Load event
''' </summary>
#End If
        ''' <summary>
        ''' Hook run at the end of SetupListOptions, so custom options are added after view, edit
        ''' and delete.
        ''' </summary>
        Sub ListOptions_Load()
        End Sub

#If 0 Then
''' <summary>
''' ListOptions Rendered event
''' </summary>
#End If
        ''' <summary>
        ''' Hook run last in RenderListOptions, after the row links and RenderListOptionsExt.
        ''' </summary>
        Sub ListOptions_Rendered()
        End Sub
    End Class

End Class
