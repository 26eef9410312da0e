''' <summary>
''' The base class of every admin page: per-request state shared by the page and its page
''' objects, the tables the pages hold, and the shared ew_* helpers.
''' </summary>
Partial Public Class AspNetMaker9_Travel_System_Centralized
    Inherits System.Web.UI.Page
    Implements System.Web.SessionState.IRequiresSessionState

    Public Const EW_DEBUG_ENABLED As Boolean = False
    Public Const EW_ROWTYPE_VIEW As Integer = 1
    Public Const EW_ROWTYPE_EDIT As Integer = 3
    Public Const EW_ROWTYPE_AGGREGATEINIT As Integer = 6
    ''' <summary>
    ''' Prefix of the session keys used by cAdvancedSecurity, giving keys such as
    ''' Travel_System_Centralized_Status and Travel_System_Centralized_UserID.
    ''' </summary>
    Public Const EW_SESSION_PREFIX As String = "Travel_System_Centralized_"

    ' Table objects of this request, shared by all page objects of the page
    Public Agents As cAgents
    Public Users As cUsers

    ' Per-request state, kept in HttpContext.Items so that nested page objects reach it
    Private Shared Property RequestItem(ByVal name As String) As Object
        Get
            ' HttpContext.Items lasts for one request only, so these Shared properties still hold
            ' per-request values; a name never set reads as Nothing.
            Return HttpContext.Current.Items("ew_" & name)
        End Get
        Set(ByVal value As Object)
            HttpContext.Current.Items("ew_" & name) = value
        End Set
    End Property

    ''' <summary>
    ''' Nothing until something sets it; the stored Object is converted to cLanguage on return.
    ''' </summary>
    Public Shared Property Language() As cLanguage
        Get
            Return RequestItem("Language")
        End Get
        Set(ByVal value As cLanguage)
            RequestItem("Language") = value
        End Set
    End Property

    Public Shared Property Security() As cAdvancedSecurity
        Get
            Return RequestItem("Security")
        End Get
        Set(ByVal value As cAdvancedSecurity)
            RequestItem("Security") = value
        End Set
    End Property

    Public Shared Property Conn() As cConnection
        Get
            Return RequestItem("Conn")
        End Get
        Set(ByVal value As cConnection)
            RequestItem("Conn") = value
        End Set
    End Property

    Public Shared Property ObjForm() As cFormObj
        Get
            Return RequestItem("ObjForm")
        End Get
        Set(ByVal value As cFormObj)
            RequestItem("ObjForm") = value
        End Set
    End Property

    Public Shared Property CurrentPage() As AspNetMakerPage
        Get
            Return RequestItem("CurrentPage")
        End Get
        Set(ByVal value As AspNetMakerPage)
            RequestItem("CurrentPage") = value
        End Set
    End Property

    Public Shared Property CurrentTable() As cTable
        Get
            Return RequestItem("CurrentTable")
        End Get
        Set(ByVal value As cTable)
            RequestItem("CurrentTable") = value
        End Set
    End Property

    ''' <summary>
    ''' Convert.ToString turns an unset entry into an empty string, so callers can compare with ""
    ''' without a null check.
    ''' </summary>
    Public Shared Property gsExport() As String
        Get
            Return Convert.ToString(RequestItem("gsExport"))
        End Get
        Set(ByVal value As String)
            RequestItem("gsExport") = value
        End Set
    End Property

    Public Shared Property gsExportFile() As String
        Get
            Return Convert.ToString(RequestItem("gsExportFile"))
        End Get
        Set(ByVal value As String)
            RequestItem("gsExportFile") = value
        End Set
    End Property

    ' Lookup work variable
    Public Shared Property sLookupTblFilter() As String
        Get
            Return Convert.ToString(RequestItem("sLookupTblFilter"))
        End Get
        Set(ByVal value As String)
            RequestItem("sLookupTblFilter") = value
        End Set
    End Property

    ' Global page events
    Public Sub Page_Loading()
    End Sub

    Public Sub Page_Unloaded()
    End Sub

    ' --- Request, response and session ---

    Public Shared Function ew_Get(ByVal name As String) As String
        ' A missing parameter comes back as "", not Nothing, because Convert.ToString(Nothing)
        ' returns an empty string.
        Return Convert.ToString(HttpContext.Current.Request.QueryString(name))
    End Function

    Public Shared Function ew_Post(ByVal name As String) As String
        Return Convert.ToString(HttpContext.Current.Request.Form(name))
    End Function

    Public Shared Property ew_Session(ByVal name As String) As Object
        Get
            ' Session is available because the class implements IRequiresSessionState; values come
            ' back as Object, so readers convert them, as CurrentUserLevelID does with
            ' ew_ConvertToInt.
            Return HttpContext.Current.Session(name)
        End Get
        Set(ByVal value As Object)
            HttpContext.Current.Session(name) = value
        End Set
    End Property

    Public Shared Sub ew_Write(ByVal value As Object)
        HttpContext.Current.Response.Write(value)
    End Sub

    Public Shared Sub ew_End()
        ' Response.End throws ThreadAbortException, so statements after the call do not run,
        ' though Finally blocks still do.
        HttpContext.Current.Response.End()
    End Sub

    ' Response headers: no caching unless asked for
    Public Shared Sub ew_Header(ByVal cache As Boolean)
        Dim resp As HttpResponse = HttpContext.Current.Response
        If Not cache Then
            ' NoCache, no-store and Expires -1 together keep the page from being reused; with
            ' cache True only the content type and charset are set.
            resp.Cache.SetCacheability(HttpCacheability.NoCache)
            resp.Cache.SetNoStore()
            resp.Expires = -1
        End If
        resp.ContentType = "text/html"
        resp.Charset = "utf-8"
    End Sub

    ' File name of the current page, e.g. "Agentslist.aspx"
    Public Shared Function ew_CurrentPage() As String
        ' GetFileName drops the folders, so /admin/Agentslist.aspx gives Agentslist.aspx.
        Return System.IO.Path.GetFileName(HttpContext.Current.Request.Path)
    End Function

    ' Path and query string of the current request
    Public Shared Function ew_CurrentUrl() As String
        Return HttpContext.Current.Request.RawUrl
    End Function

    ' A URL relative to this page made absolute; URLs that name a scheme stay as they are
    Public Shared Function ew_ConvertFullUrl(ByVal url As String) As String
        ' Any colon counts as a scheme, so such URLs stay unchanged; otherwise the URL is resolved
        ' against the request URL, so Agentsview.aspx?AgentID=3 from a page in /admin/ becomes the
        ' absolute URL of /admin/Agentsview.aspx?AgentID=3.
        If url = "" OrElse url.Contains(":") Then Return url
        Return New Uri(HttpContext.Current.Request.Url, url).AbsoluteUri
    End Function

    ' --- Values ---

    Public Shared Function ew_Empty(ByVal value As Object) As Boolean
        ' Nothing, DBNull and text that is blank after trimming count as empty; 0 and False do
        ' not, since they convert to "0" and "False".
        Return value Is Nothing OrElse IsDBNull(value) OrElse Convert.ToString(value).Trim() = ""
    End Function

    Public Shared Function ew_NotEmpty(ByVal value As Object) As Boolean
        Return Not ew_Empty(value)
    End Function

    Public Shared Function ew_ConvertToInt(ByVal value As Object) As Integer
        ' Non-numeric input gives 0; numbers are truncated toward zero, so "3.9" gives 3 and
        ' "-3.9" gives -3, while values outside the Int32 range make Convert.ToInt32 throw
        ' OverflowException.
        If ew_Empty(value) OrElse Not IsNumeric(value) Then Return 0
        Return Convert.ToInt32(Math.Truncate(Convert.ToDouble(value)))
    End Function

    Public Shared Function ew_ConvertToBool(ByVal value As Object) As Boolean
        If ew_Empty(value) Then Return False
        ' A Boolean is returned as it is; anything else is compared as trimmed lower-case text, so
        ' " Yes " and "ON" give True, while "0" and "no" give False.
        If TypeOf value Is Boolean Then Return value
        Dim s As String = Convert.ToString(value).Trim().ToLowerInvariant()
        Return s = "1" OrElse s = "true" OrElse s = "y" OrElse s = "yes" OrElse s = "on"
    End Function

    Public Shared Function ew_SameText(ByVal a As Object, ByVal b As Object) As Boolean
        Return String.Equals(Convert.ToString(a), Convert.ToString(b), StringComparison.OrdinalIgnoreCase)
    End Function

    Public Shared Function ew_SameStr(ByVal a As Object, ByVal b As Object) As Boolean
        Return String.Equals(Convert.ToString(a), Convert.ToString(b))
    End Function

    Public Shared Function ew_IsArrayList(ByVal value As Object) As Boolean
        Return TypeOf value Is ArrayList
    End Function

    ' Date format 11: yyyy/MM/dd HH:mm:ss
    Public Shared Function ew_FormatDateTime(ByVal value As Object, ByVal format As Integer) As Object
        ' Empty or non-date input is returned unchanged, not as a string, so callers may get back
        ' DBNull or the original object.
        If ew_Empty(value) OrElse Not IsDate(value) Then Return value
        Dim d As DateTime = Convert.ToDateTime(value)
        Select Case format
            Case 11
                ' The backslashes make the slashes literal, so the separator is "/" whatever the
                ' current culture uses.
                Return d.ToString("yyyy\/MM\/dd HH:mm:ss")
            Case Else
                Return d.ToString()
        End Select
    End Function

    ' --- Encoding ---

    Public Shared Function ew_HtmlEncode(ByVal value As Object) As String
        Return HttpUtility.HtmlEncode(Convert.ToString(value))
    End Function

    Public Shared Function ew_UrlEncode(ByVal value As Object) As String
        Return HttpUtility.UrlEncode(Convert.ToString(value))
    End Function

    ' Text for a JavaScript string in double quotes
    Public Shared Function ew_JsEncode2(ByVal value As Object) As String
        ' Backslashes are doubled first so the backslashes added by the later escapes are not
        ' doubled again; a"b becomes a\"b.
        Return Convert.ToString(value).Replace("\", "\\").Replace("""", "\""").Replace(vbCr, "\r").Replace(vbLf, "\n")
    End Function

    Public Shared Function ew_BtnCaption(ByVal caption As String) As String
        Return ew_HtmlEncode(caption)
    End Function

    ' A key table as a JavaScript object literal that can stand inside a double-quoted attribute
    Public Shared Function ew_ArrayToJsonAttr(ByVal values As Hashtable) As String
        Dim parts As New List(Of String)
        For Each k As Object In values.Keys
            ' Keys are written unquoted; values get ew_JsEncode2's escaping plus escaped single
            ' quotes for the single-quoted literal, and the finished text is HTML-encoded so its
            ' quotes cannot end the attribute.
            parts.Add(k & ":'" & ew_JsEncode2(values(k)).Replace("'", "\'") & "'")
        Next
        Return ew_HtmlEncode("{" & String.Join(",", parts.ToArray()) & "}")
    End Function

    ' --- SQL ---

    Public Shared Function ew_AdjustSql(ByVal value As Object) As String
        ' Trims the value and doubles single quotes for use inside a quoted SQL literal, so it's
        ' becomes it''s; Nothing becomes an empty string.
        Return Convert.ToString(value).Trim().Replace("'", "''")
    End Function

    Public Shared Sub ew_AddFilter(ByRef filter As String, ByVal newFilter As String)
        ' A blank new filter leaves filter unchanged, and a blank filter takes the new one as is;
        ' otherwise both are wrapped, so A=1 and B=2 give (A=1) AND (B=2).
        If Trim(newFilter) = "" Then Exit Sub
        If Trim(filter) <> "" Then
            filter = "(" & filter & ") AND (" & newFilter & ")"
        Else
            filter = newFilter
        End If
    End Sub

    ' --- Messages and attributes ---

    Public Shared Sub ew_AddMessage(ByRef msg As String, ByVal msgToAdd As String)
        If ew_Empty(msgToAdd) Then Exit Sub
        If ew_NotEmpty(msg) Then msg &= "<br />"
        msg &= msgToAdd
    End Sub

    Public Shared Sub ew_SetAttr(ByVal attrs As cAttributes, ByVal values As String(,))
        For i As Integer = 0 To values.GetUpperBound(0)
            ' values has one row per attribute, with the name in column 0 and the value in column
            ' 1; a name already set is overwritten.
            attrs(values(i, 0)) = values(i, 1)
        Next
    End Sub

    ' Debug messages are collected for the request only
    Public Shared Sub ew_SetDebugMsg(ByVal msg As String)
        ' Items is cleared with the request, so messages do not carry over; the & operator treats
        ' the first, still unset value as empty text.
        HttpContext.Current.Items("ew_DebugMsg") &= msg & "<br />"
    End Sub

    ' This site makes no temporary images for exports, so there is none to remove
    Public Shared Sub ew_DeleteTmpImages()
    End Sub

    ' Form values of a post
    Public Class cFormObj
        Public Function GetValue(ByVal name As String) As String
            Return ew_Post(name)
        End Function
    End Class

    ' HTML attributes by name, written as ' name="value"'
    Public Class cAttributes
        ''' <summary>
        ''' OrderedDictionary keeps the order in which names were first set, and ToString writes
        ''' them in that order; setting a name again keeps its place.
        ''' </summary>
        Private ReadOnly m_Values As New System.Collections.Specialized.OrderedDictionary

        Default Public Property Item(ByVal name As String) As String
            Get
                Return Convert.ToString(m_Values(name))
            End Get
            Set(ByVal value As String)
                m_Values(name) = value
            End Set
        End Property

        Public Sub Clear()
            m_Values.Clear()
        End Sub

        Public Overrides Function ToString() As String
            Dim sb As New StringBuilder
            For Each k As String In m_Values.Keys
                ' Empty values are left out entirely; values are HTML-encoded, but names are
                ' written as they are.
                If ew_NotEmpty(m_Values(k)) Then sb.Append(" " & k & "=""" & ew_HtmlEncode(m_Values(k)) & """")
            Next
            Return sb.ToString()
        End Function
    End Class
End Class
