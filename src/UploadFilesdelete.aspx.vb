Option Strict Off
Option Explicit On

Imports System.Web

Partial Public Class UploadFilesdelete
    Inherits AspNetMaker9_Travel_System_Centralized

    ''' <summary>
    ''' Created in Page_Load and disposed in Page_Unload, so it lives for one request.
    ''' </summary>
    Public UploadFiles_delete As cUploadFiles_delete

    '
    ' Page Load event.
    '
    Protected Sub Page_Load(sender As Object, e As System.EventArgs)
        UploadFiles_delete = New cUploadFiles_delete(Me)
        CurrentPage = UploadFiles_delete
        ' Page_Init redirects a visitor who is not signed in or lacks the delete right, and the
        ' redirect ends the response before Page_Main runs.
        UploadFiles_delete.Page_Init()
        Response.Buffer = True
        ew_Header(False)
        UploadFiles_delete.Page_Main()
    End Sub

    '
    ' Page Unload event.
    '
    Protected Sub Page_Unload(sender As Object, e As System.EventArgs)
        If Not UploadFiles_delete Is Nothing Then
            UploadFiles_delete.Dispose()
        End If
    End Sub

    ''' <summary>
    ''' The delete page of UploadFiles: a GET shows the chosen records (UploadFileID, or several
    ''' key_m) for confirmation; the post (a_delete=D) deletes them and their files in the upload
    ''' folder, then returns with the success or failure message.
    ''' </summary>
    Public Class cUploadFiles_delete
        Inherits AspNetMakerPage
        Implements IDisposable

        Public PageHeader As String = ""
        Public PageFooter As String = ""
        Public TotalRecs As Integer
        Public RecCnt As Integer
        Public RecKeys As New ArrayList ' Keys of the chosen records
        Public Recordset As SqlClient.SqlDataReader

        '
        ' Messages, kept in Session until shown
        '
        Public Property Message() As String
            Get
                Return ew_Session("Travel_System_Centralized_Message")
            End Get
            Set(v As String)
                ' A missing Session entry reads as an empty string through Convert.ToString;
                ' ew_AddMessage then combines v into it and the result is written back, so each of
                ' the three setters adds to a pending message rather than replacing it.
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
            m_PageID = "delete"
            m_PageObjName = "UploadFiles_delete"
            m_PageObjTypeName = "cUploadFiles_delete"
            If Language Is Nothing Then Language = New cLanguage(Me)
            ' Created only when absent, so a table object already held by the parent page is
            ' reused.
            If UploadFiles Is Nothing Then UploadFiles = New cUploadFiles(Me)
            m_TableName = "UploadFiles"
            m_Table = UploadFiles
            CurrentTable = UploadFiles
            If Conn Is Nothing Then Conn = New cConnection
        End Sub

        '
        ' Init page object: sign-in and delete right
        '
        Sub Page_Init()
            Security = New cAdvancedSecurity(Me)
            If Not Security.IsLoggedIn() Then Security.AutoLogin()
            ' The user level is loaded only for a signed-in user, and CanDelete below is read
            ' after it.
            If Security.IsLoggedIn() Then Security.LoadCurrentUserLevel(TableName)
            ' Either failure saves this URL and redirects to login.aspx, which ends the response.
            If Not Security.IsLoggedIn() OrElse Not Security.CanDelete Then
                Security.SaveLastUrl()
                Page_Terminate("login.aspx")
            End If
            ' Reached only by a signed-in user with the delete right.
            Security.LoadUserID()
            ParentPage.Page_Loading()
        End Sub

        '
        ' Page terminate: closes the connection, then redirects when a URL is given
        '
        Overloads Sub Dispose() Implements IDisposable.Dispose
            ' An empty URL releases the connection and table without redirecting.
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
        ' Page main
        '
        Sub Page_Main()
            ' The chosen keys; with no valid key back to the list
            UploadFiles.CurrentFilter = UploadFiles.ChosenKeysFilter(RecKeys)
            ' ChosenKeysFilter fills RecKeys and returns the filter; an empty filter redirects to
            ' the list, which ends the response, so a delete never runs without chosen keys.
            If UploadFiles.CurrentFilter = "" Then Page_Terminate("UploadFileslist.aspx")

            ' Only a post with a_delete = "D" deletes; any other request leaves CurrentFilter set
            ' for the confirmation listing.
            If ew_Post("a_delete") = "D" Then
                If DeleteRows() Then
                    SuccessMessage = Language.Phrase("DeleteSuccess")
                End If
                ' The return happens whether the delete succeeded or not; the success or failure
                ' message waits in Session for the next page.
                Page_Terminate(UploadFiles.ReturnUrl)
            End If
        End Sub

        ' The chosen records, counted in TotalRecs
        Function LoadRecordset() As SqlClient.SqlDataReader
            Dim sFilter As String = UploadFiles.CurrentFilter
            ' Recordset_Selecting may change the filter; writing it back to CurrentFilter makes
            ' the count, the rows read and the later DELETE all use the same filter.
            UploadFiles.Recordset_Selecting(sFilter)
            UploadFiles.CurrentFilter = sFilter
            ' TotalRecs counts the chosen rows with that filter; two chosen keys that both exist
            ' give 2.
            TotalRecs = ew_ConvertToInt(Conn.ExecuteScalar("SELECT COUNT(*) FROM [dbo].[UploadFiles] WHERE " & sFilter))
            Dim rs As SqlClient.SqlDataReader = Conn.GetDataReader(UploadFiles.SQL)
            UploadFiles.Recordset_Selected(rs)
            Return rs
        End Function

        ' Load row values from recordset
        Sub LoadRowValues(ByRef dr As SqlClient.SqlDataReader)
            Dim row As System.Collections.Specialized.OrderedDictionary = Conn.GetRow(dr)
            UploadFiles.Row_Selected(row)
            UploadFiles.UploadFileID.DbValue = row("UploadFileID")
            ' The Upload column goes both to the upload helper, which resolves the file and its
            ' link, and to the field's own DbValue.
            UploadFiles.zUpload.Upload.DbValue = row("Upload")
            UploadFiles.zUpload.DbValue = row("Upload")
            UploadFiles.Title.DbValue = row("Title")
        End Sub

        ' Render row values: the file name linked to the file, and the title
        Sub RenderRow()
            UploadFiles.Row_Rendering()
            If UploadFiles.RowType = EW_ROWTYPE_VIEW Then
                UploadFiles.zUpload.ViewValue = UploadFiles.zUpload.CurrentValue
                ' Without a stored file name the link is empty.
                UploadFiles.zUpload.HrefValue = If(ew_NotEmpty(UploadFiles.zUpload.Upload.DbValue), UploadFiles.zUpload.Upload.Url, "")
                UploadFiles.Title.ViewValue = UploadFiles.Title.CurrentValue
            End If
            UploadFiles.Row_Rendered()
        End Sub

        ' Deletes the chosen rows, then their files; False with the failure message on an error
        Function DeleteRows() As Boolean
            ' File paths are collected first, while the rows still hold their Upload values; the
            ' files are removed only after the rows are deleted.
            Dim files As New List(Of String)
            ' Using closes the reader before the DELETE runs on the same connection.
            Using rs As SqlClient.SqlDataReader = LoadRecordset()
                While rs.Read()
                    UploadFiles.zUpload.Upload.DbValue = rs("Upload")
                    ' A row whose file cannot be resolved adds nothing to the list.
                    If UploadFiles.zUpload.Upload.PhysicalFile IsNot Nothing Then files.Add(UploadFiles.zUpload.Upload.PhysicalFile)
                End While
            End Using
            Try
                ' The DELETE uses the same CurrentFilter as LoadRecordset; zero deleted rows gives
                ' the NoRecord failure and no file is touched.
                If Conn.Execute("DELETE FROM [dbo].[UploadFiles] WHERE " & UploadFiles.CurrentFilter) = 0 Then
                    FailureMessage = Language.Phrase("NoRecord")
                    Return False
                End If
                For Each sFile As String In files
                    ' A file already missing is skipped; an I/O exception here comes after the
                    ' DELETE and is reported through the Catch like a database error.
                    If System.IO.File.Exists(sFile) Then System.IO.File.Delete(sFile)
                Next
            Catch e As Exception
                FailureMessage = e.Message
                Return False
            End Try
            Return True
        End Function
    End Class
End Class
