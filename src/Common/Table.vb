Partial Public Class AspNetMaker9_Travel_System_Centralized

    ''' <summary>
    ''' A field of a table: its column, the values of the row being shown and how it renders.
    ''' </summary>
    Partial Public Class cField
        ''' <summary>
        ''' The owning table. The constructor registers the field in Table.Fields, and the Session
        ''' keys and caption lookups below go through this table.
        ''' </summary>
        Public Table As cTable
        ''' <summary>
        ''' FldVar is the key in Table.Fields and the suffix of the field's Session keys. FldName
        ''' goes into SQL brackets, URLs and parameter names. The two can differ: zName maps to the
        ''' column Name.
        ''' </summary>
        Public FldVar As String ' Name in code (e.g. zEmail)
        Public FldName As String ' Column name (e.g. Email)
        ''' <summary>
        ''' The value that KeyFilter, KeyUrl and the edit page's update and render read. The DbValue
        ''' and QueryStringValue setters overwrite it, and so does the page's form loading.
        ''' </summary>
        Public CurrentValue As Object
        ''' <summary>
        ''' The posted value. Validation reads it before the page copies it into CurrentValue.
        ''' </summary>
        Public FormValue As Object
        Public EditValue As Object
        Public ViewValue As Object
        ''' <summary>
        ''' When this is empty, LinkAttributes returns "", so no href is written for the field.
        ''' </summary>
        Public HrefValue As Object = ""
        Public TooltipValue As String = ""
        Public LinkCustomAttributes As String = ""
        Public ViewCustomAttributes As String = ""
        Public EditCustomAttributes As String = ""
        Public CellCustomAttributes As String = ""
        Public CustomMsg As String = ""
        Public Visible As Boolean = True
        ''' <summary>
        ''' cTable.ResetAttrs clears these for every row, so link attributes of one row do not carry
        ''' into the next.
        ''' </summary>
        Public LinkAttrs As New cAttributes

        ''' <summary>
        ''' Fields.Add throws for a FldVar already registered. The order in which fields are
        ''' constructed is the order of Fields.Values, which ResetAttrs and the edit page's
        ''' LoadFormValues walk.
        ''' </summary>
        Public Sub New(ByVal table As cTable, ByVal fldVar As String, ByVal fldName As String)
            Me.Table = table
            Me.FldVar = fldVar
            Me.FldName = fldName
            table.Fields.Add(fldVar, Me)
        End Sub

        Public ReadOnly Property FldExpression() As String
            Get
                ' For example, FldName "Name" gives "[Name]". Filters, IN lists and ORDER BY use
                ' this form.
                Return "[" & FldName & "]"
            End Get
        End Property

        Private m_DbValue As Object

        ' The value read from the database; it becomes the current value
        Public Property DbValue() As Object
            Get
                Return m_DbValue
            End Get
            Set(ByVal value As Object)
                ' m_DbValue keeps the database value even after CurrentValue is later replaced by
                ' a posted value.
                m_DbValue = value
                CurrentValue = value
            End Set
        End Property

        Private m_QueryStringValue As Object

        ' The value from the query string; it becomes the current value
        Public Property QueryStringValue() As Object
            Get
                Return m_QueryStringValue
            End Get
            Set(ByVal value As Object)
                m_QueryStringValue = value
                CurrentValue = value
            End Set
        End Property

        ' Kept in Session for the table
        Public Property SessionValue() As Object
            Get
                ' The key is the table's Session prefix plus "fld_" and FldVar, so equal FldVars
                ' in different tables do not collide.
                Return ew_Session(Table.SessionKey("fld_" & FldVar))
            End Get
            Set(ByVal value As Object)
                ew_Session(Table.SessionKey("fld_" & FldVar)) = value
            End Set
        End Property

        ' Sort of this field in the list: "ASC", "DESC" or ""
        Public Property Sort() As String
            Get
                ' Convert.ToString of a missing Session entry gives "", so an unsorted field reads
                ' "".
                Return Convert.ToString(ew_Session(Table.SessionKey("sort_" & FldVar)))
            End Get
            Set(ByVal value As String)
                ew_Session(Table.SessionKey("sort_" & FldVar)) = value
            End Set
        End Property

        Public Function ReverseSort() As String
            ' Anything but "ASC" gives "ASC", including "" and "DESC". An unsorted column
            ' therefore sorts ascending first, and each later click flips the direction.
            Return If(Sort = "ASC", "DESC", "ASC")
        End Function

        Public ReadOnly Property FldCaption() As String
            Get
                ' The phrase is looked up by the table's var and this field's var, with FldName
                ' passed as the third argument.
                Return Language.FieldPhrase(Table.TableVar, FldVar, FldName)
            End Get
        End Property

        ' Captions of the values of a check box or option field (none are set: callers use Y/N)
        Public Function FldTagCaption(ByVal i As Integer) As String
            Return ""
        End Function

        ' The view value of a list cell; a blank cell when there is none
        Public ReadOnly Property ListViewValue() As String
            Get
                ' "&nbsp;" keeps an empty list cell from collapsing.
                If ew_Empty(ViewValue) Then Return "&nbsp;"
                Return Convert.ToString(ViewValue)
            End Get
        End Property

        Private Shared Function Attrs(ByVal custom As String) As String
            ' A non-empty string is trimmed and prefixed with one space so it can follow the tag
            ' name or a previous attribute. For example, " class=x " gives " class=x". A string of
            ' only spaces gives " ".
            Return If(custom <> "", " " & custom.Trim(), "")
        End Function

        Public ReadOnly Property ViewAttributes() As String
            Get
                Return Attrs(ViewCustomAttributes)
            End Get
        End Property

        Public ReadOnly Property EditAttributes() As String
            Get
                Return Attrs(EditCustomAttributes)
            End Get
        End Property

        Public ReadOnly Property CellAttributes() As String
            Get
                Return Attrs(CellCustomAttributes)
            End Get
        End Property

        ' href and link attributes; empty when the field has no link
        Public ReadOnly Property LinkAttributes() As String
            Get
                If ew_Empty(HrefValue) Then Return ""
                ' HrefValue is HTML-encoded inside the quotes, so "a.aspx?x=1&y=2" is written as
                ' href="a.aspx?x=1&amp;y=2". LinkAttrs and then the custom attributes follow.
                Return " href=""" & ew_HtmlEncode(HrefValue) & """" & LinkAttrs.ToString() & Attrs(LinkCustomAttributes)
            End Get
        End Property
    End Class

    ''' <summary>
    ''' A table of the database as the pages see it: its fields, its SQL, the list state kept in
    ''' Session (sort, filter, page, records per page) and the URLs of its pages.
    ''' </summary>
    Public Class cTable
        Implements IDisposable

        Public TableVar As String
        Public TableName As String
        ''' <summary>
        ''' The FldVars of the key fields. KeyFilter and KeyUrl walk all of them, while
        ''' ChosenKeysFilter uses only the first, so a table needs at least one.
        ''' </summary>
        Public KeyFieldVars As String()
        ''' <summary>
        ''' Keyed by FldVar and ordered by field construction. Field() reads it.
        ''' </summary>
        Public Fields As New System.Collections.Specialized.OrderedDictionary
        Public Export As String = ""
        Public ExportAll As Boolean = True
        ''' <summary>
        ''' When this is non-empty, SortUrl gives no sort link. The edit page uses "I" to load and
        ''' "U" to save.
        ''' </summary>
        Public CurrentAction As String = ""
        ''' <summary>
        ''' Added to the WHERE clause of SQL, ListSQL and SelectCountSQL.
        ''' </summary>
        Public CurrentFilter As String = ""
        ''' <summary>
        ''' The FldName of the requested sort column. UpdateSort compares it with each field.
        ''' </summary>
        Public CurrentOrder As String = ""
        Public CurrentOrderType As String = ""
        Public CurrentDetailTable As String = ""
        Public UseTokenInUrl As Boolean = False
        Public GridAddRowCount As Integer = 5
        Public AllowAddDeleteRow As Boolean = True
        Public EventCancelled As Boolean = False
        Public RowType As Integer
        Public CssClass As String = ""
        Public RowAttrs As New cAttributes
        Public TableCustomInnerHtml As String = ""
        ''' <summary>
        ''' Only SQL appends this. ListSQL orders by SessionOrderBy instead.
        ''' </summary>
        Public SqlOrderBy As String = ""
        ''' <summary>
        ''' A name-to-value store kept apart from KeyFieldVars. A name never set reads back as
        ''' Nothing.
        ''' </summary>
        Private ReadOnly m_Keys As New Hashtable

        Public Sub New(ByVal tableVar As String, ByVal tableName As String, ByVal ParamArray keyFieldVars As String())
            Me.TableVar = tableVar
            Me.TableName = tableName
            Me.KeyFieldVars = keyFieldVars
        End Sub

        Public Function SessionKey(ByVal name As String) As String
            ' For example, TableVar "UploadFiles" and name "start" give EW_SESSION_PREFIX &
            ' "UploadFiles_start", which keeps each table's list state apart.
            Return EW_SESSION_PREFIX & TableVar & "_" & name
        End Function

        Private Property SessionItem(ByVal name As String) As Object
            Get
                Return ew_Session(SessionKey(name))
            End Get
            Set(ByVal value As Object)
                ew_Session(SessionKey(name)) = value
            End Set
        End Property

        Public ReadOnly Property TableCaption() As String
            Get
                Return Language.TablePhrase(TableVar, TableVar)
            End Get
        End Property

        Public Function Field(ByVal fldVar As String) As cField
            ' An unknown fldVar gives Nothing, so a caller that uses the result fails there.
            Return Fields(fldVar)
        End Function

        ' --- Keys ---

        Public Sub SetKey(ByVal name As String, ByVal value As Object)
            m_Keys(name) = value
        End Sub

        Public Function GetKey(ByVal name As String) As Object
            Return m_Keys(name)
        End Function

        ' The current row's key as a filter; the values go to SQL as parameters
        Public ReadOnly Property KeyFilter() As String
            Get
                ' Each key field becomes "[col] = @key_col", and the parts are joined with AND. A
                ' single key DictionaryID gives "[DictionaryID] = @key_DictionaryID". Reading this
                ' property also sets Conn.Params from each key's CurrentValue at that moment, so
                ' it must be read after the key values are set and before the command runs.
                Dim parts As New List(Of String)
                For Each fldVar As String In KeyFieldVars
                    Dim fld As cField = Field(fldVar)
                    parts.Add(fld.FldExpression & " = @key_" & fld.FldName)
                    Conn.Params("@key_" & fld.FldName) = fld.CurrentValue
                Next
                Return String.Join(" AND ", parts.ToArray())
            End Get
        End Property

        ' The filter of the rows a delete page was given: the key_m values (posted, else in the
        ' query string), else the key in the query string. The whole-number keys go to SQL as
        ' parameters and into recKeys; "" when there is none.
        Public Function ChosenKeysFilter(ByVal recKeys As ArrayList) As String
            ' Keys come from the posted key_m values first, then key_m in the query string, and
            ' only then from the single query value named after the first key's column.
            Dim req As HttpRequest = HttpContext.Current.Request
            Dim fld As cField = Field(KeyFieldVars(0))
            Dim keys As String() = If(req.Form.GetValues("key_m"), req.QueryString.GetValues("key_m"))
            If keys Is Nothing AndAlso ew_Get(fld.FldName) <> "" Then keys = New String() {ew_Get(fld.FldName)}
            Dim params As New List(Of String)
            ' Each key is trimmed and must parse as an Integer. Unparsable keys and keys already
            ' in recKeys, including ones there before the call, are skipped. For example, {"5", "
            ' 7", "5", "x"} adds "5" and "7" to recKeys, sets @key_m0 = 5 and @key_m1 = 7, and
            ' returns "[col] IN (@key_m0, @key_m1)".
            For Each sKey As String In If(keys, New String() {})
                Dim iKey As Integer
                If Integer.TryParse(sKey.Trim(), iKey) AndAlso Not recKeys.Contains(iKey.ToString()) Then
                    recKeys.Add(iKey.ToString())
                    ' The name is built from params.Count before the Add, so parameters are
                    ' numbered 0, 1, 2 in the order they are accepted.
                    Conn.Params("@key_m" & params.Count) = iKey
                    params.Add("@key_m" & params.Count)
                End If
            Next
            If params.Count = 0 Then Return ""
            Return fld.FldExpression & " IN (" & String.Join(", ", params.ToArray()) & ")"
        End Function

        ' "AgentID=5" for the current row
        Public Function KeyUrl(ByVal page As String, Optional ByVal action As String = "") As String
            ' The action goes straight after "?", and "&" is added only when something is already
            ' there. With key AgentID = 5, KeyUrl("x.aspx") gives "x.aspx?AgentID=5".
            ' KeyUrl("list.aspx", "a=edit") gives "list.aspx?a=edit&AgentID=5". Values are
            ' URL-encoded.
            Dim sUrl As String = page & "?" & action
            For Each fldVar As String In KeyFieldVars
                If Not sUrl.EndsWith("?") Then sUrl &= "&"
                sUrl &= Field(fldVar).FldName & "=" & ew_UrlEncode(Field(fldVar).CurrentValue)
            Next
            Return sUrl
        End Function

        ' --- URLs ---

        Public ReadOnly Property ListUrl() As String
            Get
                ' The list and add URLs carry no key. The view, edit, copy and delete URLs do,
                ' taken from the current row.
                Return TableVar & "list.aspx"
            End Get
        End Property

        Public ReadOnly Property AddUrl() As String
            Get
                Return TableVar & "add.aspx"
            End Get
        End Property

        Public ReadOnly Property ViewUrl() As String
            Get
                Return KeyUrl(TableVar & "view.aspx")
            End Get
        End Property

        Public ReadOnly Property EditUrl() As String
            Get
                Return KeyUrl(TableVar & "edit.aspx")
            End Get
        End Property

        Public ReadOnly Property CopyUrl() As String
            Get
                ' Same page as AddUrl but keyed, so the add page is given the row to copy.
                Return KeyUrl(TableVar & "add.aspx")
            End Get
        End Property

        Public ReadOnly Property DeleteUrl() As String
            Get
                Return KeyUrl(TableVar & "delete.aspx")
            End Get
        End Property

        Public ReadOnly Property InlineEditUrl() As String
            Get
                ' The inline edit and copy actions stay on the list page, with the action placed
                ' before the key.
                Return KeyUrl(ListUrl, "a=edit")
            End Get
        End Property

        Public ReadOnly Property InlineCopyUrl() As String
            Get
                Return KeyUrl(ListUrl, "a=copy")
            End Get
        End Property

        ' Where add/edit/delete pages return to: the saved URL, else the list
        Public Property ReturnUrl() As String
            Get
                Dim sUrl As String = Convert.ToString(SessionItem("ReturnUrl"))
                ' An unset or empty Session value falls back to the list page.
                Return If(sUrl <> "", sUrl, ListUrl)
            End Get
            Set(ByVal value As String)
                SessionItem("ReturnUrl") = value
            End Set
        End Property

        Public Property ExportReturnUrl() As String
            Get
                Dim sUrl As String = Convert.ToString(SessionItem("ExportReturnUrl"))
                Return If(sUrl <> "", sUrl, ListUrl)
            End Get
            Set(ByVal value As String)
                SessionItem("ExportReturnUrl") = value
            End Set
        End Property

        ' --- List state kept in Session ---

        Public Property RecordsPerPage() As Integer
            Get
                ' The paging state is kept in Session under the names "RecPerPage" and "start", so
                ' it lasts across requests for this table.
                Return ew_ConvertToInt(SessionItem("RecPerPage"))
            End Get
            Set(ByVal value As Integer)
                SessionItem("RecPerPage") = value
            End Set
        End Property

        Public Property StartRecordNumber() As Integer
            Get
                Return ew_ConvertToInt(SessionItem("start"))
            End Get
            Set(ByVal value As Integer)
                SessionItem("start") = value
            End Set
        End Property

        Public Property SessionOrderBy() As String
            Get
                Return Convert.ToString(SessionItem("OrderBy"))
            End Get
            Set(ByVal value As String)
                SessionItem("OrderBy") = value
            End Set
        End Property

        Public Property SessionWhere() As String
            Get
                Return Convert.ToString(SessionItem("Where"))
            End Get
            Set(ByVal value As String)
                SessionItem("Where") = value
            End Set
        End Property

        ' --- Sorting ---

        ' Sorts by fld when it is the requested order; a single column sort at a time
        Public Sub UpdateSort(ByVal fld As cField)
            ' Call this for every field. Only the field whose FldName matches CurrentOrder gets a
            ' sort, and the others are reset to "", so one column at a time is marked. For
            ' example, "Title" with "desc" gives Sort "DESC" and SessionOrderBy "[Title] DESC",
            ' while any other order type gives "ASC".
            If CurrentOrder = fld.FldName Then
                Dim sortType As String = If(ew_SameText(CurrentOrderType, "DESC"), "DESC", "ASC")
                fld.Sort = sortType
                ' SessionOrderBy changes only when a field matches, so a request without a
                ' matching order keeps the previous order.
                SessionOrderBy = fld.FldExpression & " " & sortType
            Else
                fld.Sort = ""
            End If
        End Sub

        ' The URL that sorts the list by fld; none while exporting or in a grid action
        Public Function SortUrl(ByVal fld As cField) As String
            If CurrentAction <> "" OrElse Export <> "" Then Return ""
            ' The link asks for the reverse of the field's current sort. For example, a field
            ' sorted "ASC" links with ordertype=DESC on the current page.
            Return ew_CurrentPage() & "?order=" & ew_UrlEncode(fld.FldName) & "&ordertype=" & fld.ReverseSort()
        End Function

        ' --- SQL ---

        Public Overridable ReadOnly Property SqlSelect() As String
            Get
                ' Overridable, so a table class can supply its own select.
                Return "SELECT * FROM [dbo].[" & TableName & "]"
            End Get
        End Property

        Private Shared Function WhereClause(ByVal ParamArray filters As String()) As String
            Dim sWhere As String = ""
            For Each f As String In filters
                ' The filters are folded in order through ew_AddFilter. If the result stays "", no
                ' WHERE is written.
                ew_AddFilter(sWhere, f)
            Next
            Return If(sWhere <> "", " WHERE " & sWhere, "")
        End Function

        ' The list: Session filter and current filter, in the Session order
        Public ReadOnly Property ListSQL() As String
            Get
                ' The list uses the Session filter plus the current filter, and the Session order.
                Dim sOrderBy As String = SessionOrderBy
                Return SqlSelect & WhereClause(SessionWhere, CurrentFilter) & If(sOrderBy <> "", " ORDER BY " & sOrderBy, "")
            End Get
        End Property

        Public ReadOnly Property SelectCountSQL() As String
            Get
                ' Uses the same WHERE as ListSQL, so the count matches the listed rows. Order is
                ' irrelevant to a count.
                Return "SELECT COUNT(*) FROM [dbo].[" & TableName & "]" & WhereClause(SessionWhere, CurrentFilter)
            End Get
        End Property

        ' The rows of the current filter
        Public ReadOnly Property SQL() As String
            Get
                ' Unlike ListSQL, this ignores the Session filter and order. The edit page sets
                ' CurrentFilter to the key filter and reads this.
                Return SqlSelect & WhereClause(CurrentFilter) & If(SqlOrderBy <> "", " ORDER BY " & SqlOrderBy, "")
            End Get
        End Property

        ' --- Lookups: the rows of sql as options, index 0 the value (first column), index 1 its
        ' text as HTML (second column) ---

        Protected Shared Function LookupList(ByVal sql As String) As ArrayList
            Dim list As New ArrayList
            ' The query must return at least two columns. The reader is closed in Finally even
            ' when a read throws.
            Dim dr As System.Data.SqlClient.SqlDataReader = Conn.GetTempDataReader(sql)
            Try
                While dr.Read()
                    ' Only the text is HTML-encoded, so it is ready for markup while the value
                    ' stays raw for comparison and posting.
                    list.Add(LookupOption(dr(0), ew_HtmlEncode(dr(1))))
                End While
            Finally
                Conn.CloseTempDataReader()
            End Try
            Return list
        End Function

        Protected Shared Function LookupOption(ByVal value As Object, ByVal text As String) As System.Collections.Specialized.OrderedDictionary
            ' The keys are the Integers 0 and 1, added in that order, so reading by position and
            ' reading by key give the same item.
            Dim od As New System.Collections.Specialized.OrderedDictionary
            od.Add(0, value)
            od.Add(1, text)
            Return od
        End Function
        ' --- Row attributes ---

        Public Sub ResetAttrs()
            ' Called before each row is rendered, so classes and attributes from the previous row
            ' do not leak.
            CssClass = ""
            RowAttrs.Clear()
            For Each fld As cField In Fields.Values
                fld.LinkAttrs.Clear()
            Next
        End Sub

        Public ReadOnly Property RowAttributes() As String
            Get
                ' For example, CssClass "ewRow" gives ` class="ewRow"`, followed by the RowAttrs.
                ' An empty CssClass writes no class attribute.
                Return If(CssClass <> "", " class=""" & CssClass & """", "") & RowAttrs.ToString()
            End Get
        End Property

        ' --- Table events ---

        Public Overridable Sub Recordset_Selecting(ByRef filter As String)
        End Sub

        ''' <summary>
        ''' Empty hooks that a table class can override. The pages call them around selecting and
        ''' rendering rows.
        ''' </summary>
        Public Overridable Sub Recordset_Selected(ByVal rs As System.Data.Common.DbDataReader)
        End Sub

        ''' <summary>
        ''' Taken ByRef: the edit page passes the key filter and then queries with whatever the
        ''' override leaves.
        ''' </summary>
        Public Overridable Sub Row_Selecting(ByRef filter As String)
        End Sub

        ''' <summary>
        ''' Receives the row before its values are copied into the fields.
        ''' </summary>
        Public Overridable Sub Row_Selected(ByVal row As System.Collections.Specialized.OrderedDictionary)
        End Sub

        Public Overridable Sub Row_Rendering()
        End Sub

        Public Overridable Sub Row_Rendered()
        End Sub

        ' The table holds no unmanaged resources: the connection is the page's
        Public Sub Dispose() Implements IDisposable.Dispose
        End Sub
    End Class
End Class
