Option Strict Off
Option Explicit On

Imports System.Web

Partial Public Class UploadFilesview
    Inherits AspNetMaker9_Travel_System_Centralized

    ''' <summary>
    ''' Created in Page_Load and disposed in Page_Unload, so it lives for one request.
    ''' </summary>
    Public UploadFiles_view As cUploadFiles_view

    '
    ' Page Load event.
    '
    Protected Sub Page_Load(sender As Object, e As System.EventArgs)
        UploadFiles_view = New cUploadFiles_view(Me)
        CurrentPage = UploadFiles_view
        ' Page_Init sends a visitor who is not signed in to login.aspx and one without the view
        ' right to the list; each redirect ends the response before Page_Main.
        UploadFiles_view.Page_Init()
        Response.Buffer = True
        ew_Header(False)
        UploadFiles_view.Page_Main()
    End Sub

    '
    ' Page Unload event.
    '
    Protected Sub Page_Unload(sender As Object, e As System.EventArgs)
        If Not UploadFiles_view Is Nothing Then
            UploadFiles_view.Dispose()
        End If
    End Sub

    ''' <summary>
    ''' The view page for one UploadFiles record: checks login and view right, loads the row named
    ''' by the UploadFileID query value, links the file in the upload folder and shows the users'
    ''' names.
    ''' </summary>
    Public Class cUploadFiles_view
        Inherits AspNetMakerPage
        Implements IDisposable

        Public AddUrl As String = ""
        Public EditUrl As String = ""
        Public DeleteUrl As String = ""
        Public ListUrl As String = ""
        Public ExportPrintUrl As String = ""
        Public PageHeader As String = ""
        Public PageFooter As String = ""
        ''' <summary>
        ''' Holds the UploadFileID query value, from which the constructor builds the print link.
        ''' </summary>
        Public RecKey As New System.Collections.Hashtable
        ''' <summary>
        ''' Holds the single print option, added in Page_Init.
        ''' </summary>
        Public ExportOptions As cListOptions ' Export options

        '
        ' Messages, kept in Session until shown
        '
        Public Property Message() As String
            Get
                Return ew_Session("Travel_System_Centralized_Message")
            End Get
            Set(v As String)
                ' A missing Session entry reads as an empty string; ew_AddMessage combines v into
                ' it and the result is written back, so each of the three setters adds to a
                ' pending message instead of replacing it.
                Dim msg As String = Convert.ToString(ew_Session("Travel_System_Centralized_Message"))
                ew_AddMessage(msg, v)
                ew_Session("Travel_System_Centralized_Message") = msg
            End Set
        End Property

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
        ' Show message: plain, success, failure, each cleared once written
        '
        Public Sub ShowMessage()
            Dim sMessage As String
            ' Each message is cleared only after it is written, so one set before a redirect
            ' survives until a page shows it.
            sMessage = Message
            If ew_NotEmpty(sMessage) Then
                ew_Write("<p class=""ewMessage"">" & sMessage & "</p>")
                ew_Session("Travel_System_Centralized_Message") = ""
            End If
            sMessage = SuccessMessage
            If ew_NotEmpty(sMessage) Then
                ew_Write("<p class=""ewSuccessMessage"">" & sMessage & "</p>")
                ew_Session("Travel_System_Centralized_Success_Message") = ""
            End If
            sMessage = FailureMessage
            If ew_NotEmpty(sMessage) Then
                ew_Write("<p class=""ewErrorMessage"">" & sMessage & "</p>")
                ew_Session("Travel_System_Centralized_Failure_Message") = ""
            End If
        End Sub

        ' Show Page Header
        Public Sub ShowPageHeader()
            If ew_NotEmpty(PageHeader) Then ew_Write("<p class=""aspnetmaker"">" & PageHeader & "</p>")
        End Sub

        ' Show Page Footer
        Public Sub ShowPageFooter()
            If ew_NotEmpty(PageFooter) Then ew_Write("<p class=""aspnetmaker"">" & PageFooter & "</p>")
        End Sub

        ' Page URL, ending in "?" so that callers append "name=value"
        Public ReadOnly Property PageUrl() As String
            Get
                Return ew_CurrentPage() & "?"
            End Get
        End Property

        Public Shadows Property UploadFiles() As cUploadFiles
            Get
                ' Stored on ParentPage, so the hosting page and this page object share one table
                ' object.
                Return ParentPage.UploadFiles
            End Get
            Set(v As cUploadFiles)
                ParentPage.UploadFiles = v
            End Set
        End Property

        ' Constructor
        Sub New(ByRef APage As AspNetMaker9_Travel_System_Centralized)
            m_ParentPage = APage
            m_Page = Me
            m_PageID = "view"
            m_PageObjName = "UploadFiles_view"
            m_PageObjTypeName = "cUploadFiles_view"
            If Language Is Nothing Then Language = New cLanguage(Me)
            ' Created only when absent, so a table object already held by the parent page is
            ' reused.
            If UploadFiles Is Nothing Then UploadFiles = New cUploadFiles(Me)
            m_TableName = "UploadFiles"
            m_Table = UploadFiles
            CurrentTable = UploadFiles

            ' Export settings
            Dim sExportLink As String = ""
            ' With UploadFileID=5 in the query, RecKey holds 5 and ExportPrintUrl becomes PageUrl
            ' followed by export=print&UploadFileID=5; without it only export=print is appended.
            If ew_NotEmpty(ew_Get("UploadFileID")) Then
                RecKey("UploadFileID") = ew_Get("UploadFileID")
                sExportLink = "&UploadFileID=" & ew_UrlEncode(RecKey("UploadFileID"))
            End If
            ExportPrintUrl = PageUrl & "export=print" & sExportLink

            ' Database connection
            If Conn Is Nothing Then Conn = New cConnection

            ' ExportOptions
            ExportOptions = New cListOptions
            ExportOptions.Tag = "span"
            ExportOptions.Separator = "&nbsp;&nbsp;"
        End Sub

        '
        ' Init page object: sign-in and view right, export parameters
        '
        Sub Page_Init()
            Security = New cAdvancedSecurity(Me)
            If Not Security.IsLoggedIn() Then Security.AutoLogin()
            If Not Security.IsLoggedIn() Then
                Security.SaveLastUrl()
                Page_Terminate("login.aspx")
            End If
            ' Reached only by a signed-in user, since the redirect above ends the response.
            Security.LoadCurrentUserLevel(TableName)
            If Not Security.CanView Then
                Security.SaveLastUrl()
                ' A signed-in user without the view right goes back to the list, not to the
                ' sign-in page.
                Page_Terminate("UploadFileslist.aspx")
            End If
            Security.LoadUserID()

            ' Get export parameters
            If ew_Get("export") <> "" Then
                ' An export query value puts the page into export mode; otherwise the current URL
                ' is kept as the return target for a later export.
                UploadFiles.Export = ew_Get("export")
            Else
                UploadFiles.ExportReturnUrl = ew_CurrentUrl()
            End If
            gsExport = UploadFiles.Export
            ' The export file name is the table's TableVar, with _5 appended for UploadFileID=5.
            gsExportFile = UploadFiles.TableVar
            If ew_Get("UploadFileID") <> "" Then gsExportFile &= "_" & ew_Get("UploadFileID")

            ' Printer friendly, the only export option; hidden while exporting
            Dim oListOpt As cListOption = ExportOptions.Add("print")
            oListOpt.Body = "<a href=""" & ExportPrintUrl & """>" & Language.Phrase("PrinterFriendly") & "</a>"
            oListOpt.Visible = ew_Empty(UploadFiles.Export)
            ' Page_Loading runs last, so only a permitted user reaches it.
            ParentPage.Page_Loading()
        End Sub

        '
        ' Page terminate: closes the connection, then redirects when a URL is given
        '
        Overloads Sub Dispose() Implements IDisposable.Dispose
            Page_Terminate("")
        End Sub

        Sub Page_Terminate(url As String)
            ' The unload event runs first, then the connection and table are disposed; with a
            ' non-empty URL the buffered output is cleared and the redirect follows.
            ParentPage.Page_Unloaded()
            Conn.Dispose()
            UploadFiles.Dispose()
            If ew_NotEmpty(url) Then
                HttpContext.Current.Response.Clear()
                HttpContext.Current.Response.Redirect(url)
            End If
        End Sub

        '
        ' Page main: load the record of the key, else back to the list with the no-record message
        '
        Sub Page_Main()
            ' The key is taken only from a non-empty query value; LoadRow then refuses one that is
            ' not numeric.
            If ew_Get("UploadFileID") <> "" Then UploadFiles.UploadFileID.QueryStringValue = ew_Get("UploadFileID")
            UploadFiles.CurrentAction = "I"
            ' A failed load adds NoRecord only when no other message is pending, then returns to
            ' the list, which shows the message from Session.
            If Not LoadRow() Then
                If ew_Empty(SuccessMessage) AndAlso ew_Empty(FailureMessage) Then
                    FailureMessage = Language.Phrase("NoRecord")
                End If
                Page_Terminate("UploadFileslist.aspx")
            End If
            ' The view row type selects the display branch in RenderRow.
            UploadFiles.RowType = EW_ROWTYPE_VIEW
            UploadFiles.ResetAttrs()
            RenderRow()
        End Sub

        ' Load row based on key values
        Function LoadRow() As Boolean
            ' A non-numeric key such as "abc" returns False before any filter is built or query
            ' run.
            If Not IsNumeric(UploadFiles.UploadFileID.CurrentValue) Then Return False
            Dim sFilter As String = UploadFiles.KeyFilter
            ' Row_Selecting may change the filter before it becomes CurrentFilter.
            UploadFiles.Row_Selecting(sFilter)
            UploadFiles.CurrentFilter = sFilter
            Try
                Dim drRow As SqlClient.SqlDataReader = Conn.GetTempDataReader(UploadFiles.SQL)
                ' No row returns False; the Finally block still closes the temporary reader, as it
                ' does after an exception.
                If Not drRow.Read Then Return False
                LoadRowValues(drRow)
                Return True
            Catch
                Return False
            Finally
                Conn.CloseTempDataReader()
            End Try
        End Function

        ' Load row values from recordset
        Sub LoadRowValues(ByRef dr As SqlClient.SqlDataReader)
            Dim row As System.Collections.Specialized.OrderedDictionary = Conn.GetRow(dr)
            UploadFiles.Row_Selected(row)
            UploadFiles.UploadFileID.DbValue = row("UploadFileID")
            ' Upload goes both to the upload helper, which builds the file link, and to the
            ' field's own DbValue.
            UploadFiles.zUpload.Upload.DbValue = row("Upload")
            UploadFiles.zUpload.DbValue = row("Upload")
            UploadFiles.Title.DbValue = row("Title")
            ' Only this page loads the user and date columns; RenderRow turns the user IDs into
            ' names.
            UploadFiles.UserID_Add.DbValue = row("UserID_Add")
            UploadFiles.Date_Add.DbValue = row("Date_Add")
            UploadFiles.UserID_Edit.DbValue = row("UserID_Edit")
            UploadFiles.Date_Edit.DbValue = row("Date_Edit")
        End Sub

        ' A user's full name, else the ID itself; DBNull for no user
        Private Function UserName(ByVal userID As Object) As Object
            ' An empty ID becomes DBNull, so no lookup query runs.
            If ew_Empty(userID) Then Return DBNull.Value
            ' The ID is set as the @UserID parameter before the reader opens the lookup.
            Conn.Params("@UserID") = userID
            Dim drWrk As SqlClient.SqlDataReader = Conn.GetTempDataReader("SELECT [FullName] FROM [dbo].[Users] WHERE [UserID] = @UserID")
            ' With no Users row for an ID such as 7, the ID itself, 7, is shown instead of a name.
            UserName = If(drWrk.Read, drWrk("FullName"), userID)
            Conn.CloseTempDataReader()
        End Function

        ' Render row values based on field settings
        Sub RenderRow()
            ' The action URLs are copied from the table before the row events run.
            AddUrl = UploadFiles.AddUrl
            EditUrl = UploadFiles.EditUrl
            DeleteUrl = UploadFiles.DeleteUrl
            ListUrl = UploadFiles.ListUrl
            UploadFiles.Row_Rendering()

            If UploadFiles.RowType = EW_ROWTYPE_VIEW Then ' View row
                ' Upload: the file name, linked to the file in the upload folder
                UploadFiles.zUpload.ViewValue = UploadFiles.zUpload.CurrentValue
                If ew_NotEmpty(UploadFiles.zUpload.Upload.DbValue) Then
                    UploadFiles.zUpload.HrefValue = UploadFiles.zUpload.Upload.Url
                    ' The link from Upload.Url is turned into a full URL only during an export; on
                    ' screen it stays as Upload.Url gives it.
                    If UploadFiles.Export <> "" Then UploadFiles.zUpload.HrefValue = ew_ConvertFullUrl(UploadFiles.zUpload.HrefValue)
                Else
                    UploadFiles.zUpload.HrefValue = ""
                End If
                UploadFiles.Title.ViewValue = UploadFiles.Title.CurrentValue
                ' Each non-empty user ID costs one lookup; the adding and editing users are looked
                ' up one after the other, each with its own temporary reader on the shared
                ' connection.
                UploadFiles.UserID_Add.ViewValue = UserName(UploadFiles.UserID_Add.CurrentValue)
                UploadFiles.Date_Add.ViewValue = ew_FormatDateTime(UploadFiles.Date_Add.CurrentValue, 11)
                UploadFiles.UserID_Edit.ViewValue = UserName(UploadFiles.UserID_Edit.CurrentValue)
                UploadFiles.Date_Edit.ViewValue = ew_FormatDateTime(UploadFiles.Date_Edit.CurrentValue, 11)
            End If
            UploadFiles.Row_Rendered()
        End Sub
    End Class
End Class
