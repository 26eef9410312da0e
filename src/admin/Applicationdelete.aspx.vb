Option Strict Off
Option Explicit On

Imports System.Web

Partial Class Applicationdelete
    Inherits AspNetMaker9_Travel_System_Centralized

    Public Application_delete As cApplication_delete

    '
    ' Page Load event (the markup sets AutoEventWireup="false", so the events are wired here)
    '
    Protected Sub Page_Load(sender As Object, e As System.EventArgs) Handles Me.Load
        Application_delete = New cApplication_delete(Me)
        CurrentPage = Application_delete
        ' Page_Init may redirect to the sign-in page; the redirect ends the request.
        Application_delete.Page_Init()
        Response.Buffer = True
        ew_Header(False)
        ' A post deletes and redirects; a GET only sets the filter that the markup loads.
        Application_delete.Page_Main()
    End Sub

    '
    ' Page Unload event
    '
    Protected Sub Page_Unload(sender As Object, e As System.EventArgs) Handles Me.Unload
        If Not Application_delete Is Nothing Then
            Application_delete.Dispose()
        End If
    End Sub

    ''' <summary>
    ''' The delete page of the Application table: checks login and the delete right, takes the
    ''' keys (ApplicationID or several key_m), lets the markup show the chosen rows and, on the
    ''' post (a_delete=D), deletes them and returns with a message.
    ''' </summary>
    Public Class cApplication_delete
        Inherits AspNetMakerPage
        Implements IDisposable

        Public PageHeader As String = ""
        Public PageFooter As String = ""
        Public TotalRecs As Integer
        Public RecCnt As Integer
        Public RecKeys As New System.Collections.ArrayList ' Valid keys of the chosen rows
        Public Recordset As SqlClient.SqlDataReader

        '
        ' Messages, kept in Session so that they show on the page the user returns to
        '
        Public Property Message() As String
            Get
                Return ew_Session("Travel_System_Centralized_Message")
            End Get
            Set(v As String)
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

        ' Writes the pending messages (plain, success, failure) once and clears them
        Public Sub ShowMessage()
            ShowOne("Travel_System_Centralized_Message", "ewMessage")
            ShowOne("Travel_System_Centralized_Success_Message", "ewSuccessMessage")
            ShowOne("Travel_System_Centralized_Failure_Message", "ewErrorMessage")
        End Sub

        Private Sub ShowOne(sKey As String, sClass As String)
            Dim sMessage As String = Convert.ToString(ew_Session(sKey))
            If ew_NotEmpty(sMessage) Then
                ew_Write("<p class=""" & sClass & """>" & sMessage & "</p>")
                ew_Session(sKey) = ""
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

        Public Property Application() As cApplication
            Get
                ' The table object lives on the parent page, where the markup reads it.
                Return ParentPage.Application
            End Get
            Set(v As cApplication)
                ParentPage.Application = v
            End Set
        End Property

        ' Constructor
        Sub New(ByRef APage As AspNetMaker9_Travel_System_Centralized)
            m_ParentPage = APage
            m_Page = Me
            m_PageID = "delete"
            m_PageObjName = "Application_delete"
            m_PageObjTypeName = "cApplication_delete"
            If Language Is Nothing Then Language = New cLanguage(Me)
            If Application Is Nothing Then Application = New cApplication(Me)
            m_TableName = "Application"
            m_Table = Application
            CurrentTable = Application

            ' Database connection
            If Conn Is Nothing Then Conn = New cConnection
        End Sub

        '
        ' Init page object: a visitor who is not signed in or has no delete right goes to login
        '
        Sub Page_Init()
            Security = New cAdvancedSecurity(Me)
            If Not Security.IsLoggedIn() Then Security.AutoLogin()
            Security.LoadCurrentUserLevel(TableName)
            If Not Security.IsLoggedIn() OrElse Not Security.CanDelete Then
                Security.SaveLastUrl()
                Page_Terminate("login.aspx")
            End If
            Security.LoadUserID()
        End Sub

        '
        ' Page terminate
        '
        Overloads Sub Dispose() Implements IDisposable.Dispose
            Page_Terminate("")
        End Sub

        ' Closes the connection, then redirects when a URL is given (the redirect ends the request)
        Sub Page_Terminate(url As String)
            Conn.Dispose()
            Application.Dispose()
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
            Application.CurrentFilter = Application.ChosenKeysFilter(RecKeys)
            If Application.CurrentFilter = "" Then Page_Terminate("Applicationlist.aspx")

            ' Delete on the post, then return with the message
            If ew_Post("a_delete") <> "" Then
                Application.CurrentAction = ew_Post("a_delete")
            Else
                Application.CurrentAction = "I" ' Display record
            End If
            If Application.CurrentAction = "D" Then
                If DeleteRows() Then
                    SuccessMessage = Language.Phrase("DeleteSuccess")
                End If
                Page_Terminate(Application.ReturnUrl)
            End If
        End Sub

        ' Deletes the chosen rows in one parameterised statement
        Function DeleteRows() As Boolean
            Try
                If Conn.Execute("DELETE FROM [dbo].[" & Application.TableName & "] WHERE " & Application.CurrentFilter) > 0 Then Return True
                FailureMessage = Language.Phrase("NoRecord") ' Nothing was left to delete
            Catch e As Exception
                FailureMessage = e.Message
            End Try
            Return False
        End Function

        ' Counts the chosen rows and opens a reader on them
        Function LoadRecordset() As SqlClient.SqlDataReader
            TotalRecs = ew_ConvertToInt(Conn.ExecuteScalar("SELECT COUNT(*) FROM [dbo].[" & Application.TableName & "] WHERE " & Application.CurrentFilter))
            Return Conn.GetDataReader(Application.SQL)
        End Function

        ' Load row values from recordset; the flags become "1" or "0", as the markup compares them
        Sub LoadRowValues(ByRef dr As SqlClient.SqlDataReader)
            If dr Is Nothing Then Return
            Dim row As System.Collections.Specialized.OrderedDictionary = Conn.GetRow(dr)
            Application.Row_Selected(row)
            Application.ApplicationID.DbValue = row("ApplicationID")
            Application.ApplicationName.DbValue = row("ApplicationName")
            Application.ApplicationName_EN.DbValue = row("ApplicationName_EN")
            Application.Show_About.DbValue = IIf(ew_ConvertToBool(row("Show_About")), "1", "0")
            Application.Show_Terms.DbValue = IIf(ew_ConvertToBool(row("Show_Terms")), "1", "0")
            Application.Show_FAQ.DbValue = IIf(ew_ConvertToBool(row("Show_FAQ")), "1", "0")
            Application.Show_The_Travel_System_Website.DbValue = IIf(ew_ConvertToBool(row("Show_The_Travel_System_Website")), "1", "0")
            Application.ViewsAR.DbValue = row("ViewsAR")
            Application.ViewsEN.DbValue = row("ViewsEN")
        End Sub

        ' Render row values
        Sub RenderRow()
            Application.Row_Rendering()
            If Application.RowType = EW_ROWTYPE_VIEW Then ' View row
                For Each fld As cField In Application.Fields.Values
                    fld.ViewValue = fld.CurrentValue
                    fld.ViewCustomAttributes = ""
                Next
                ' The flags show as Y or N
                For Each fld As cField In New cField() {Application.Show_About, Application.Show_Terms, Application.Show_FAQ, Application.Show_The_Travel_System_Website}
                    If Convert.ToString(fld.CurrentValue) = "1" Then
                        fld.ViewValue = IIf(fld.FldTagCaption(1) <> "", fld.FldTagCaption(1), "Y")
                    Else
                        fld.ViewValue = IIf(fld.FldTagCaption(2) <> "", fld.FldTagCaption(2), "N")
                    End If
                Next
            End If
            Application.Row_Rendered()
        End Sub
    End Class
End Class
