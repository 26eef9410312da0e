' Renders the Agents admin list page: a paged, sortable HTML grid with pager panels above and
' below, a records-per-page selector and an add link, all written straight to an HtmlTextWriter.
' The first constructor call loads a shared string resource and a list of file dependencies.
' FrameworkInitialize attaches these to each instance and builds the control tree. That tree
' registers __RenderContent as the render method of the master page's Content region.
' __RenderContent does nearly all the work: it loads the recordset, settles the start, stop and
' page-size values, writes the headers, skips to the first row of the page, writes each row and
' then closes the recordset. Paging state lives in the Agents and Agents_list objects, which the
' render steps read and update in a fixed order.
Imports System.Web.UI

Namespace ASP
''' <summary>
''' Page type served at ~/admin/Agentslist.aspx, built on Global.Agentslist. The objects Agents,
''' Agents_list, Language and Security are referenced here without qualification.
''' </summary>
<System.Runtime.CompilerServices.CompilerGlobalScope()> _
Public Class Agentslist
    Inherits Global.Agentslist

    ''' <summary>
    ''' Shared by every instance. The first constructor that finds it False fills the two fields
    ''' below, and later constructors skip that block.
    ''' </summary>
    Private Shared __initialized As Boolean
    ''' <summary>
    ''' Holds what ReadStringResource returned. FrameworkInitialize passes it to
    ''' SetStringResourcePointer, so the WriteUTF8ResourceString calls in __RenderContent can copy
    ''' static markup blocks from it by offset and length.
    ''' </summary>
    Private Shared __stringResource As Object
    ''' <summary>
    ''' Wrapped form of the six dependency paths, attached to every instance in FrameworkInitialize.
    ''' </summary>
    Private Shared __fileDependencies As Object

    ''' <summary>
    ''' Sets the virtual path on each instance but fills the shared fields only once. The script
    ''' timeout line sits outside the one-time block, so it runs on every construction.
    ''' </summary>
    <DebuggerNonUserCode()> _
    Public Sub New()
        Me.AppRelativeVirtualPath = "~/admin/Agentslist.aspx"
        If Not __initialized Then
            __stringResource = Me.ReadStringResource()
            ' New String(5) creates six elements, indices 0 through 5, one for each path assigned
            ' below.
            Dim dependencies As String() = New String(5) {}
            dependencies(0) = "~/admin/Agentslist.aspx"
            dependencies(1) = "~/admin/ewmenu.ascx"
            dependencies(2) = "~/admin/ewmenu.ascx.vb"
            dependencies(3) = "~/admin/masterpage.master"
            dependencies(4) = "~/admin/masterpage.master.vb"
            dependencies(5) = "~/admin/Agentslist.aspx.vb"
            __fileDependencies = Me.GetWrappedFileDependencies(dependencies)
            ' The flag is set only after both shared fields are assigned, so any later instance
            ' that sees True finds both already filled.
            __initialized = True
        End If
        Me.Server.ScriptTimeout = 30000000
    End Sub

    ''' <summary>
    ''' Serves as the template builder for the Content region. It adds no child controls; it only
    ''' hands that region's rendering to __RenderContent through a render delegate.
    ''' </summary>
    <DebuggerNonUserCode()> _
    Private Sub __BuildControlContent(ByVal __ctrl As Control)
        __ctrl.SetRenderMethodDelegate(New RenderMethod(AddressOf __RenderContent))
    End Sub

    ''' <summary>
    ''' Writes the whole Content region in one pass. Static script blocks, pager panels and the add
    ''' link appear only when Agents.Export is empty, so an export request receives just the title,
    ''' the grid and the footer. The method reads and sets StartRec, StopRec, RecCnt, RowCnt and
    ''' Pager on Agents_list as it goes, and it expects Agents and Agents_list to be ready when
    ''' rendering starts.
    ''' </summary>
    Private Sub __RenderContent(ByVal __w As HtmlTextWriter, ByVal parameterContainer As Control)
        __w.Write(vbCrLf)
        ' ew_Empty on Export gates the two resource blocks and the script line between them, so
        ' they are written only for normal display and never for an export.
        If AspNetMaker9_Travel_System_Centralized.ew_Empty(Agents.Export) Then
            Me.WriteUTF8ResourceString(__w, 13075, 509, True)
            ' This line is written between two resource blocks. Its place inside the surrounding
            ' script markup therefore depends on those blocks keeping their offsets and lengths.
            __w.Write(vbCrLf & "Agents_list.ValidateRequired = true; // uses JavaScript validation" & vbCrLf)
            Me.WriteUTF8ResourceString(__w, 13584, 416, True)
        End If
        ' The recordset is loaded before any paging arithmetic, and the lines after it rely on
        ' TotalRecs. The reader stays open while rows are written and is closed after the grid.
        Agents_list.Recordset = Agents_list.LoadRecordset()
        Agents_list.StartRec = 1
        ' A page size of zero or less means show everything. With TotalRecs 37 and DisplayRecs 0,
        ' DisplayRecs becomes 37, so one page holds all rows.
        If Agents_list.DisplayRecs <= 0 Then Agents_list.DisplayRecs = Agents_list.TotalRecs
        ' StartRec stays at 1 only when ExportAll is True and Export is non-empty. In every other
        ' case SetUpStartRec gets the chance to move it to another record.
        If Not Agents.ExportAll OrElse Not AspNetMaker9_Travel_System_Centralized.ew_NotEmpty(Agents.Export) Then Agents_list.SetUpStartRec()
        __w.Write(vbCrLf & "<p class=""aspnetmaker ewTitle"" style=""white-space: nowrap;"">")
        __w.Write(Language.Phrase("TblTypeVIEW"))
        __w.Write(Agents.TableCaption)
        __w.Write(vbCrLf & "&nbsp;&nbsp;")
        ' The export options are rendered inside the title paragraph, after the table caption and
        ' two non-breaking spaces.
        Agents_list.ExportOptions.Render("body")
        __w.Write(vbCrLf & "</p>" & vbCrLf)
        Agents_list.ShowPageHeader()
        Agents_list.ShowMessage()
        ' Opens the outer ewGrid table. It is closed after the lower panel in every case,
        ' including exports and empty results.
        __w.Write(vbCrLf & "<br />" & vbCrLf & "<table cellspacing=""0"" class=""ewGrid""><tr><td class=""ewGridContent"">" & vbCrLf)
        ' The upper panel holds the pager, the page-size selector and the add link. It is written
        ' only for normal display.
        If AspNetMaker9_Travel_System_Centralized.ew_Empty(Agents.Export) Then
            __w.Write(vbCrLf & "<div class=""ewGridUpperPanel"">" & vbCrLf)
            ' The pager form is left out while CurrentAction is gridadd or gridedit, so no paging
            ' controls appear while rows are being entered or edited.
            If Agents.CurrentAction <> "gridadd" AndAlso Agents.CurrentAction <> "gridedit" Then
                __w.Write(vbCrLf & "<form name=""ewpagerform"" id=""ewpagerform"" class=""ewForm"">" & vbCrLf & "<table border=""0"" cellspacing=""0"" cellpadding=""0"" class=""ewPager"">" & vbCrLf & vbTab & "<tr>" & vbCrLf & vbTab & vbTab & "<td>" & vbCrLf)
                ' The pager is built lazily from StartRec, DisplayRecs and TotalRecs. The lower
                ' panel tests the same field and reuses this object, so both pagers show the same
                ' figures.
                If Agents_list.Pager Is Nothing Then Agents_list.Pager = New AspNetMaker9_Travel_System_Centralized.cPrevNextPager(Agents_list.StartRec, Agents_list.DisplayRecs, Agents_list.TotalRecs)
                ' With records, this branch writes first, previous, a page-number box, next and
                ' last, then "of" plus PageCount and a from–to–of record range. Without records,
                ' one message takes their place.
                If Agents_list.Pager.RecordCount > 0 Then
                    __w.Write(vbCrLf & vbTab & "<table border=""0"" cellspacing=""0"" cellpadding=""0""><tr><td><span class=""aspnetmaker"">")
                    __w.Write(Language.Phrase("Page"))
                    __w.Write("&nbsp;</span></td>" & vbCrLf & "<!--first page button-->" & vbCrLf & vbTab)
                    ' Each enabled button is a link made of PageUrl with start= and that button's
                    ' Start value appended directly. A disabled button is a greyed image with no
                    ' link. The previous, next and last buttons below follow the same rule with
                    ' their own Start values.
                    If Agents_list.Pager.FirstButton.Enabled Then
                        __w.Write(vbCrLf & vbTab & "<td><a href=""")
                        __w.Write(Agents_list.PageUrl)
                        __w.Write("start=")
                        __w.Write(Agents_list.Pager.FirstButton.Start)
                        __w.Write("""><img src=""aspximages/first.gif"" alt=""")
                        __w.Write(Language.Phrase("PagerFirst"))
                        __w.Write(""" width=""16"" height=""16"" border=""0""></a></td>" & vbCrLf & vbTab)
                    Else
                        __w.Write(vbCrLf & vbTab & "<td><img src=""aspximages/firstdisab.gif"" alt=""")
                        __w.Write(Language.Phrase("PagerFirst"))
                        __w.Write(""" width=""16"" height=""16"" border=""0""></td>" & vbCrLf & vbTab)
                    End If
                    __w.Write(vbCrLf & "<!--previous page button-->" & vbCrLf & vbTab)
                    If Agents_list.Pager.PrevButton.Enabled Then
                        __w.Write(vbCrLf & vbTab & "<td><a href=""")
                        __w.Write(Agents_list.PageUrl)
                        __w.Write("start=")
                        __w.Write(Agents_list.Pager.PrevButton.Start)
                        __w.Write("""><img src=""aspximages/prev.gif"" alt=""")
                        __w.Write(Language.Phrase("PagerPrevious"))
                        __w.Write(""" width=""16"" height=""16"" border=""0""></a></td>" & vbCrLf & vbTab)
                    Else
                        __w.Write(vbCrLf & vbTab & "<td><img src=""aspximages/prevdisab.gif"" alt=""")
                        __w.Write(Language.Phrase("PagerPrevious"))
                        __w.Write(""" width=""16"" height=""16"" border=""0""></td>" & vbCrLf & vbTab)
                    End If
                    ' The page box is named and identified as pageno and prefilled with
                    ' CurrentPage. The enclosing form sets no action or method, so submitting it
                    ' sends pageno back to this page as a query-string request.
                    __w.Write(vbCrLf & "<!--current page number-->" & vbCrLf & vbTab & "<td><input type=""text"" name=""")
                    __w.Write("pageno")
                    __w.Write(""" id=""")
                    __w.Write("pageno")
                    __w.Write(""" value=""")
                    __w.Write(Agents_list.Pager.CurrentPage)
                    __w.Write(""" size=""4"" /></td>" & vbCrLf & "<!--next page button-->" & vbCrLf & vbTab)
                    If Agents_list.Pager.NextButton.Enabled Then
                        __w.Write(vbCrLf & vbTab & "<td><a href=""")
                        __w.Write(Agents_list.PageUrl)
                        __w.Write("start=")
                        __w.Write(Agents_list.Pager.NextButton.Start)
                        __w.Write("""><img src=""aspximages/next.gif"" alt=""")
                        __w.Write(Language.Phrase("PagerNext"))
                        __w.Write(""" width=""16"" height=""16"" border=""0""></a></td>" & vbCrLf & vbTab)
                    Else
                        __w.Write(vbCrLf & vbTab & "<td><img src=""aspximages/nextdisab.gif"" alt=""")
                        __w.Write(Language.Phrase("PagerNext"))
                        __w.Write(""" width=""16"" height=""16"" border=""0""></td>" & vbCrLf & vbTab)
                    End If
                    __w.Write(vbCrLf & "<!--last page button-->" & vbCrLf & vbTab)
                    If Agents_list.Pager.LastButton.Enabled Then
                        __w.Write(vbCrLf & vbTab & "<td><a href=""")
                        __w.Write(Agents_list.PageUrl)
                        __w.Write("start=")
                        __w.Write(Agents_list.Pager.LastButton.Start)
                        __w.Write("""><img src=""aspximages/last.gif"" alt=""")
                        __w.Write(Language.Phrase("PagerLast"))
                        __w.Write(""" width=""16"" height=""16"" border=""0""></a></td>" & vbTab & vbCrLf & vbTab)
                    Else
                        __w.Write(vbCrLf & vbTab & "<td><img src=""aspximages/lastdisab.gif"" alt=""")
                        __w.Write(Language.Phrase("PagerLast"))
                        __w.Write(""" width=""16"" height=""16"" border=""0""></td>" & vbCrLf & vbTab)
                    End If
                    __w.Write(vbCrLf & vbTab & "<td><span class=""aspnetmaker"">&nbsp;")
                    __w.Write(Language.Phrase("Of"))
                    __w.Write("&nbsp;")
                    ' PageCount closes the button row, and the record range follows in a separate
                    ' cell using the pager's FromIndex, ToIndex and RecordCount.
                    __w.Write(Agents_list.Pager.PageCount)
                    __w.Write("</span></td>" & vbCrLf & vbTab & "</tr></table>" & vbCrLf & vbTab & "</td>" & vbTab & vbCrLf & vbTab & "<td>&nbsp;&nbsp;&nbsp;&nbsp;</td>" & vbCrLf & vbTab & "<td>" & vbCrLf & vbTab & "<span class=""aspnetmaker"">")
                    __w.Write(Language.Phrase("Record"))
                    __w.Write("&nbsp;")
                    __w.Write(Agents_list.Pager.FromIndex)
                    __w.Write("&nbsp;")
                    __w.Write(Language.Phrase("To"))
                    __w.Write("&nbsp;")
                    __w.Write(Agents_list.Pager.ToIndex)
                    __w.Write("&nbsp;")
                    __w.Write(Language.Phrase("Of"))
                    __w.Write("&nbsp;")
                    __w.Write(Agents_list.Pager.RecordCount)
                    __w.Write("</span>" & vbCrLf)
                Else
                    ' When there are no records, a user without list permission sees NoPermission.
                    ' With permission, a SearchWhere equal to exactly "0=101" shows
                    ' EnterSearchCriteria, and any other value shows NoRecord.
                    If Security.CanList Then
                        If Agents_list.SearchWhere = "0=101" Then
                            __w.Write(vbCrLf & vbTab & "<span class=""aspnetmaker"">")
                            __w.Write(Language.Phrase("EnterSearchCriteria"))
                            __w.Write("</span>" & vbCrLf & vbTab)
                        Else
                            __w.Write(vbCrLf & vbTab & "<span class=""aspnetmaker"">")
                            __w.Write(Language.Phrase("NoRecord"))
                            __w.Write("</span>" & vbCrLf & vbTab)
                        End If
                    Else
                        __w.Write(vbCrLf & vbTab & "<span class=""aspnetmaker"">")
                        __w.Write(Language.Phrase("NoPermission"))
                        __w.Write("</span>" & vbCrLf & vbTab)
                    End If
                End If
                __w.Write(vbCrLf & vbTab & vbTab & "</td>" & vbCrLf)
                ' The page-size selector appears only when records exist. Its options are 20, 50
                ' and 100, and the one equal to DisplayRecs gets selected. A size such as 37 from
                ' the show-all rule matches none of them, so the browser shows the first option.
                If Agents_list.TotalRecs > 0 Then
                    __w.Write(vbCrLf & vbTab & vbTab & "<td>&nbsp;&nbsp;&nbsp;&nbsp;</td>" & vbCrLf & vbTab & vbTab & "<td><table border=""0"" cellspacing=""0"" cellpadding=""0""><tr><td>")
                    __w.Write(Language.Phrase("RecordsPerPage"))
                    ' The hidden t field carries the value Agents alongside RecPerPage when the
                    ' select's onchange submits the pager form.
                    __w.Write("&nbsp;</td><td>" & vbCrLf & "<input type=""hidden"" id=""t"" name=""t"" value=""Agents"" />" & vbCrLf & "<select name=""")
                    __w.Write("RecPerPage")
                    __w.Write(""" id=""")
                    __w.Write("RecPerPage")
                    __w.Write(""" onchange=""this.form.submit();"" class=""aspnetmaker"">" & vbCrLf & "<option value=""20""")
                    If Agents_list.DisplayRecs = 20 Then __w.Write(" selected=""selected""")
                    __w.Write(">20</option>" & vbCrLf & "<option value=""50""")
                    If Agents_list.DisplayRecs = 50 Then __w.Write(" selected=""selected""")
                    __w.Write(">50</option>" & vbCrLf & "<option value=""100""")
                    If Agents_list.DisplayRecs = 100 Then __w.Write(" selected=""selected""")
                    __w.Write(">100</option>" & vbCrLf & "</select></td></tr></table>" & vbCrLf & vbTab & vbTab & "</td>" & vbCrLf)
                End If
                __w.Write(vbCrLf & vbTab & "</tr>" & vbCrLf & "</table>" & vbCrLf & "</form>" & vbCrLf)
            End If
            __w.Write(vbCrLf & "<div class=""aspnetmaker"">" & vbCrLf)
            ' The add link, pointing at AddUrl, is written only when Security.CanAdd is True. The
            ' surrounding div is written either way.
            If Security.CanAdd Then
                __w.Write(vbCrLf & "<a class=""ewGridLink"" href=""")
                __w.Write(Agents_list.AddUrl)
                __w.Write(""">")
                __w.Write(Language.Phrase("AddLink"))
                __w.Write("</a>&nbsp;&nbsp;" & vbCrLf)
            End If
            __w.Write(vbCrLf & "</div>" & vbCrLf & "</div>" & vbCrLf)
        End If
        ' The main form posts back to the page and wraps the grid. It is written even when
        ' TotalRecs is zero, and in that case it contains only an empty middle panel.
        __w.Write(vbCrLf & "<form name=""fAgentslist"" id=""fAgentslist"" class=""ewForm"" method=""post"">" & vbCrLf & "<input type=""hidden"" name=""t"" id=""t"" value=""Agents"" />" & vbCrLf & "<div id=""gmp_Agents"" class=""ewGridMiddlePanel"">" & vbCrLf)
        ' The header, body and row loop exist only when TotalRecs is positive. Otherwise the form
        ' closes with no table inside it.
        If Agents_list.TotalRecs > 0 Then
            __w.Write(vbCrLf & "<table cellspacing=""0"" data-rowhighlightclass=""ewTableHighlightRow"" data-rowselectclass=""ewTableSelectRow"" data-roweditclass=""ewTableEditRow"" class=""ewTable ewTableSeparate"">" & vbCrLf)
            ' TableCustomInnerHtml is written unescaped right after the opening table tag, before
            ' the thead.
            __w.Write(Agents.TableCustomInnerHtml)
            __w.Write(vbCrLf & "<thead><!-- Table header -->" & vbCrLf & vbTab & "<tr class=""ewTableHeader"">" & vbCrLf)
            ' RenderListOptions runs before the header so the option columns exist. They are
            ' rendered on the left here and on the right after the last field, mirroring how each
            ' body row renders them.
            Agents_list.RenderListOptions()
            Agents_list.ListOptions.Render("header", "left")
            ' Each field header follows one pattern. It appears only when the field is Visible. An
            ' empty SortUrl gives a plain caption cell. Otherwise it is a clickable div that calls
            ' ew_Sort with that URL, plus an up arrow for "ASC" or a down arrow for "DESC"; any
            ' other Sort value shows no arrow.
            If Agents.AgentID.Visible Then
                If Agents.SortUrl(Agents.AgentID) = "" Then
                    __w.Write(vbCrLf & vbTab & vbTab & "<td>")
                    __w.Write(Agents.AgentID.FldCaption)
                    __w.Write("</td>" & vbCrLf & vbTab)
                Else
                    __w.Write(vbCrLf & vbTab & vbTab & "<td><div class=""ewPointer"" onmousedown=""ew_Sort(event,'")
                    __w.Write(Agents.SortUrl(Agents.AgentID))
                    __w.Write("',1);"">" & vbCrLf & vbTab & vbTab & vbTab & "<table cellspacing=""0"" class=""ewTableHeaderBtn""><thead><tr><td>")
                    __w.Write(Agents.AgentID.FldCaption)
                    __w.Write("</td><td style=""width: 10px;"">")
                    If Agents.AgentID.Sort = "ASC" Then
                        __w.Write("<img src=""aspximages/sortup.gif"" width=""10"" height=""9"" border=""0"">")
                    ElseIf Agents.AgentID.Sort = "DESC" Then
                        __w.Write("<img src=""aspximages/sortdown.gif"" width=""10"" height=""9"" border=""0"">")
                    End If
                    __w.Write("</td></tr></thead></table>" & vbCrLf & vbTab & vbTab & "</div></td>" & vbCrLf & vbTab)
                End If
            End If
            ' Same header pattern as AgentID. The order of these header blocks must match the
            ' order of the body cells, or captions will sit over the wrong data.
            If Agents.AgentName_Unused.Visible Then
                If Agents.SortUrl(Agents.AgentName_Unused) = "" Then
                    __w.Write(vbCrLf & vbTab & vbTab & "<td>")
                    __w.Write(Agents.AgentName_Unused.FldCaption)
                    __w.Write("</td>" & vbCrLf & vbTab)
                Else
                    __w.Write(vbCrLf & vbTab & vbTab & "<td><div class=""ewPointer"" onmousedown=""ew_Sort(event,'")
                    __w.Write(Agents.SortUrl(Agents.AgentName_Unused))
                    __w.Write("',1);"">" & vbCrLf & vbTab & vbTab & vbTab & "<table cellspacing=""0"" class=""ewTableHeaderBtn""><thead><tr><td>")
                    __w.Write(Agents.AgentName_Unused.FldCaption)
                    __w.Write("</td><td style=""width: 10px;"">")
                    If Agents.AgentName_Unused.Sort = "ASC" Then
                        __w.Write("<img src=""aspximages/sortup.gif"" width=""10"" height=""9"" border=""0"">")
                    ElseIf Agents.AgentName_Unused.Sort = "DESC" Then
                        __w.Write("<img src=""aspximages/sortdown.gif"" width=""10"" height=""9"" border=""0"">")
                    End If
                    __w.Write("</td></tr></thead></table>" & vbCrLf & vbTab & vbTab & "</div></td>" & vbCrLf & vbTab)
                End If
            End If
            ' CountryID header. Like the others, it is skipped entirely when the field is not
            ' Visible, and the matching body cell is skipped by the same test.
            If Agents.CountryID.Visible Then
                If Agents.SortUrl(Agents.CountryID) = "" Then
                    __w.Write(vbCrLf & vbTab & vbTab & "<td>")
                    __w.Write(Agents.CountryID.FldCaption)
                    __w.Write("</td>" & vbCrLf & vbTab)
                Else
                    __w.Write(vbCrLf & vbTab & vbTab & "<td><div class=""ewPointer"" onmousedown=""ew_Sort(event,'")
                    __w.Write(Agents.SortUrl(Agents.CountryID))
                    __w.Write("',1);"">" & vbCrLf & vbTab & vbTab & vbTab & "<table cellspacing=""0"" class=""ewTableHeaderBtn""><thead><tr><td>")
                    __w.Write(Agents.CountryID.FldCaption)
                    __w.Write("</td><td style=""width: 10px;"">")
                    If Agents.CountryID.Sort = "ASC" Then
                        __w.Write("<img src=""aspximages/sortup.gif"" width=""10"" height=""9"" border=""0"">")
                    ElseIf Agents.CountryID.Sort = "DESC" Then
                        __w.Write("<img src=""aspximages/sortdown.gif"" width=""10"" height=""9"" border=""0"">")
                    End If
                    __w.Write("</td></tr></thead></table>" & vbCrLf & vbTab & vbTab & "</div></td>" & vbCrLf & vbTab)
                End If
            End If
            If Agents.Phone.Visible Then
                If Agents.SortUrl(Agents.Phone) = "" Then
                    __w.Write(vbCrLf & vbTab & vbTab & "<td>")
                    __w.Write(Agents.Phone.FldCaption)
                    __w.Write("</td>" & vbCrLf & vbTab)
                Else
                    __w.Write(vbCrLf & vbTab & vbTab & "<td><div class=""ewPointer"" onmousedown=""ew_Sort(event,'")
                    __w.Write(Agents.SortUrl(Agents.Phone))
                    __w.Write("',1);"">" & vbCrLf & vbTab & vbTab & vbTab & "<table cellspacing=""0"" class=""ewTableHeaderBtn""><thead><tr><td>")
                    __w.Write(Agents.Phone.FldCaption)
                    __w.Write("</td><td style=""width: 10px;"">")
                    If Agents.Phone.Sort = "ASC" Then
                        __w.Write("<img src=""aspximages/sortup.gif"" width=""10"" height=""9"" border=""0"">")
                    ElseIf Agents.Phone.Sort = "DESC" Then
                        __w.Write("<img src=""aspximages/sortdown.gif"" width=""10"" height=""9"" border=""0"">")
                    End If
                    __w.Write("</td></tr></thead></table>" & vbCrLf & vbTab & vbTab & "</div></td>" & vbCrLf & vbTab)
                End If
            End If
            If Agents.HotLine.Visible Then
                If Agents.SortUrl(Agents.HotLine) = "" Then
                    __w.Write(vbCrLf & vbTab & vbTab & "<td>")
                    __w.Write(Agents.HotLine.FldCaption)
                    __w.Write("</td>" & vbCrLf & vbTab)
                Else
                    __w.Write(vbCrLf & vbTab & vbTab & "<td><div class=""ewPointer"" onmousedown=""ew_Sort(event,'")
                    __w.Write(Agents.SortUrl(Agents.HotLine))
                    __w.Write("',1);"">" & vbCrLf & vbTab & vbTab & vbTab & "<table cellspacing=""0"" class=""ewTableHeaderBtn""><thead><tr><td>")
                    __w.Write(Agents.HotLine.FldCaption)
                    __w.Write("</td><td style=""width: 10px;"">")
                    If Agents.HotLine.Sort = "ASC" Then
                        __w.Write("<img src=""aspximages/sortup.gif"" width=""10"" height=""9"" border=""0"">")
                    ElseIf Agents.HotLine.Sort = "DESC" Then
                        __w.Write("<img src=""aspximages/sortdown.gif"" width=""10"" height=""9"" border=""0"">")
                    End If
                    __w.Write("</td></tr></thead></table>" & vbCrLf & vbTab & vbTab & "</div></td>" & vbCrLf & vbTab)
                End If
            End If
            ' The Show column sorts like the others, even though its body cells are checkboxes
            ' rather than text.
            If Agents.Show.Visible Then
                If Agents.SortUrl(Agents.Show) = "" Then
                    __w.Write(vbCrLf & vbTab & vbTab & "<td>")
                    __w.Write(Agents.Show.FldCaption)
                    __w.Write("</td>" & vbCrLf & vbTab)
                Else
                    __w.Write(vbCrLf & vbTab & vbTab & "<td><div class=""ewPointer"" onmousedown=""ew_Sort(event,'")
                    __w.Write(Agents.SortUrl(Agents.Show))
                    __w.Write("',1);"">" & vbCrLf & vbTab & vbTab & vbTab & "<table cellspacing=""0"" class=""ewTableHeaderBtn""><thead><tr><td>")
                    __w.Write(Agents.Show.FldCaption)
                    __w.Write("</td><td style=""width: 10px;"">")
                    If Agents.Show.Sort = "ASC" Then
                        __w.Write("<img src=""aspximages/sortup.gif"" width=""10"" height=""9"" border=""0"">")
                    ElseIf Agents.Show.Sort = "DESC" Then
                        __w.Write("<img src=""aspximages/sortdown.gif"" width=""10"" height=""9"" border=""0"">")
                    End If
                    __w.Write("</td></tr></thead></table>" & vbCrLf & vbTab & vbTab & "</div></td>" & vbCrLf & vbTab)
                End If
            End If
            ' Right-hand option headers close the header row, matching the right-hand options
            ' written at the end of each body row.
            Agents_list.ListOptions.Render("header", "right")
            __w.Write(vbCrLf & vbTab & "</tr>" & vbCrLf & "</thead>" & vbCrLf & "<tbody><!-- Table body -->" & vbCrLf)
            ' StopRec is the number of the last record to write. Exporting all sets it to
            ' TotalRecs. Otherwise it is the end of the current page capped at TotalRecs: StartRec
            ' 21 and DisplayRecs 20 give 40, so TotalRecs 45 yields 40, while TotalRecs 35 fails
            ' the test and yields 35.
            If Agents.ExportAll AndAlso AspNetMaker9_Travel_System_Centralized.ew_NotEmpty(Agents.Export) Then
                Agents_list.StopRec = Agents_list.TotalRecs
            Else
                If Agents_list.TotalRecs > Agents_list.StartRec + Agents_list.DisplayRecs - 1 Then
                    Agents_list.StopRec = Agents_list.StartRec + Agents_list.DisplayRecs - 1
                Else
                    Agents_list.StopRec = Agents_list.TotalRecs
                End If
            End If
            Dim eof As Boolean
            ' Rows before the page are consumed with Read calls, and RecCnt grows once for each
            ' successful read. With StartRec 21 the loop makes 20 reads, so the next Read in the
            ' main loop returns record 21.
            If Agents_list.Recordset IsNot Nothing AndAlso Agents_list.Recordset.HasRows Then
                For i As Integer = 1 To Agents_list.StartRec - 1
                    If Agents_list.Recordset.Read() Then
                        Agents_list.RecCnt += 1
                    End If
                Next
            ElseIf Not Agents.AllowAddDeleteRow AndAlso Agents_list.StopRec = 0 Then
                Agents_list.StopRec = Agents.GridAddRowCount
            End If
            ' One RenderRow with the aggregate-init row type runs before the row loop, after
            ' attributes are reset. RowCnt is then zeroed, so numbering of the written rows starts
            ' at 1.
            Agents.RowType = AspNetMaker9_Travel_System_Centralized.EW_ROWTYPE_AGGREGATEINIT
            Agents.ResetAttrs()
            Agents_list.RenderRow()
            Agents_list.RowCnt = 0
            eof = False
            ' Runs until RecCnt reaches StopRec. Outside gridadd, each pass reads one row until a
            ' Read returns False, after which eof stays True and no more reads are made. RecCnt
            ' advances on every pass. Only passes with RecCnt at or past StartRec write a row.
            While Agents_list.RecCnt < Agents_list.StopRec
                If Agents.CurrentAction <> "gridadd" AndAlso Not eof Then eof = Not Agents_list.Recordset.Read()
                Agents_list.RecCnt += 1
                If Agents_list.RecCnt >= Agents_list.StartRec Then
                    Agents_list.RowCnt += 1
                    ' KeyCount is set from the integer value of RowIndex for each row that is
                    ' written.
                    Agents_list.KeyCount = AspNetMaker9_Travel_System_Centralized.ew_ConvertToInt(Agents_list.RowIndex)
                    ' Attributes and the row's CSS class are cleared at the start of each written
                    ' row, before its values are loaded and rendered.
                    Agents.ResetAttrs()
                    Agents.CssClass = ""
                    ' In gridadd mode nothing is loaded from the recordset. Otherwise
                    ' LoadRowValues takes the reader's current row before RenderRow runs.
                    If Agents.CurrentAction = "gridadd" Then
                    Else
                        Agents_list.LoadRowValues(Agents_list.Recordset)
                    End If
                    ' The row type is set to view and the three mouse handlers are attached before
                    ' RenderRow. RowAttributes, written a few lines down, is read only after these
                    ' steps.
                    Agents.RowType = AspNetMaker9_Travel_System_Centralized.EW_ROWTYPE_VIEW
                    AspNetMaker9_Travel_System_Centralized.ew_SetAttr(Agents.RowAttrs, New String(,) {{"onmouseover", "ew_MouseOver(event, this);"}, {"onmouseout", "ew_MouseOut(event, this);"}, {"onclick", "ew_Click(event, this);"}})
                    ' Every value written for this row, including attributes, ListViewValue and
                    ' the option cells, is read after RenderRow and RenderListOptions have run for
                    ' it.
                    Agents_list.RenderRow()
                    Agents_list.RenderListOptions()
                    __w.Write(vbCrLf & vbTab & "<tr")
                    __w.Write(Agents.RowAttributes)
                    __w.Write(">" & vbCrLf)
                    Agents_list.ListOptions.Render("body", "left")
                    If Agents.AgentID.Visible Then
                        __w.Write(vbCrLf & vbTab & vbTab & "<td")
                        __w.Write(Agents.AgentID.CellAttributes)
                        __w.Write(">" & vbCrLf & "<div")
                        __w.Write(Agents.AgentID.ViewAttributes)
                        __w.Write(">")
                        __w.Write(Agents.AgentID.ListViewValue)
                        ' The AgentID cell carries an anchor named from PageObjName, "_row_" and
                        ' RowCnt. If PageObjName were "P", the third written row would get
                        ' P_row_3. No anchor is written when AgentID is hidden.
                        __w.Write("</div>" & vbCrLf & "<a name=""")
                        __w.Write(Agents_list.PageObjName & "_row_" & Agents_list.RowCnt)
                        __w.Write(""" id=""")
                        __w.Write(Agents_list.PageObjName & "_row_" & Agents_list.RowCnt)
                        __w.Write("""></a></td>" & vbCrLf & vbTab)
                    End If
                    ' The AgentName_Unused cell is written the same way as the other text cells:
                    ' cell attributes, then a div with view attributes around ListViewValue.
                    If Agents.AgentName_Unused.Visible Then
                        __w.Write(vbCrLf & vbTab & vbTab & "<td")
                        __w.Write(Agents.AgentName_Unused.CellAttributes)
                        __w.Write(">" & vbCrLf & "<div")
                        __w.Write(Agents.AgentName_Unused.ViewAttributes)
                        __w.Write(">")
                        __w.Write(Agents.AgentName_Unused.ListViewValue)
                        __w.Write("</div>" & vbCrLf & "</td>" & vbCrLf & vbTab)
                    End If
                    If Agents.CountryID.Visible Then
                        __w.Write(vbCrLf & vbTab & vbTab & "<td")
                        __w.Write(Agents.CountryID.CellAttributes)
                        __w.Write(">" & vbCrLf & "<div")
                        __w.Write(Agents.CountryID.ViewAttributes)
                        __w.Write(">")
                        __w.Write(Agents.CountryID.ListViewValue)
                        __w.Write("</div>" & vbCrLf & "</td>" & vbCrLf & vbTab)
                    End If
                    If Agents.Phone.Visible Then
                        __w.Write(vbCrLf & vbTab & vbTab & "<td")
                        __w.Write(Agents.Phone.CellAttributes)
                        __w.Write(">" & vbCrLf & "<div")
                        __w.Write(Agents.Phone.ViewAttributes)
                        __w.Write(">")
                        __w.Write(Agents.Phone.ListViewValue)
                        __w.Write("</div>" & vbCrLf & "</td>" & vbCrLf & vbTab)
                    End If
                    If Agents.HotLine.Visible Then
                        __w.Write(vbCrLf & vbTab & vbTab & "<td")
                        __w.Write(Agents.HotLine.CellAttributes)
                        __w.Write(">" & vbCrLf & "<div")
                        __w.Write(Agents.HotLine.ViewAttributes)
                        __w.Write(">")
                        __w.Write(Agents.HotLine.ListViewValue)
                        __w.Write("</div>" & vbCrLf & "</td>" & vbCrLf & vbTab)
                    End If
                    ' The Show cell draws a disabled checkbox with ListViewValue as its value
                    ' attribute instead of plain text.
                    If Agents.Show.Visible Then
                        __w.Write(vbCrLf & vbTab & vbTab & "<td")
                        __w.Write(Agents.Show.CellAttributes)
                        __w.Write(">" & vbCrLf)
                        ' The checkbox is checked only when CurrentValue converts to exactly "1".
                        ' Convert.ToString turns Nothing into an empty string, so a missing value
                        ' shows unchecked.
                        If Convert.ToString(Agents.Show.CurrentValue) = "1" Then
                            __w.Write(vbCrLf & "<input type=""checkbox"" value=""")
                            __w.Write(Agents.Show.ListViewValue)
                            __w.Write(""" checked onclick=""this.form.reset();"" disabled=""disabled"" />" & vbCrLf)
                        Else
                            __w.Write(vbCrLf & "<input type=""checkbox"" value=""")
                            __w.Write(Agents.Show.ListViewValue)
                            __w.Write(""" onclick=""this.form.reset();"" disabled=""disabled"" />" & vbCrLf)
                        End If
                        __w.Write(vbCrLf & "</td>" & vbCrLf & vbTab)
                    End If
                    Agents_list.ListOptions.Render("body", "right")
                    __w.Write(vbCrLf & vbTab & "</tr>" & vbCrLf)
                End If
            End While
            ' The tbody and table close only inside the TotalRecs branch, matching where they were
            ' opened.
            __w.Write(vbCrLf & "</tbody>" & vbCrLf & "</table>" & vbCrLf)
        End If
        __w.Write(vbCrLf & "</div>" & vbCrLf & "</form>" & vbCrLf)
        ' The recordset is closed and disposed once the grid is written, whether or not any rows
        ' were output. The Nothing check covers LoadRecordset returning no object.
        If Agents_list.Recordset IsNot Nothing Then
            Agents_list.Recordset.Close()
            Agents_list.Recordset.Dispose()
        End If
        ' The lower panel repeats the upper one. It adds one condition: it is written only when
        ' TotalRecs is positive. It runs under the same Export and CurrentAction tests as the
        ' upper panel.
        If Agents_list.TotalRecs > 0 Then
            If AspNetMaker9_Travel_System_Centralized.ew_Empty(Agents.Export) Then
                __w.Write(vbCrLf & "<div class=""ewGridLowerPanel"">" & vbCrLf)
                If Agents.CurrentAction <> "gridadd" AndAlso Agents.CurrentAction <> "gridedit" Then
                    __w.Write(vbCrLf & "<form name=""ewpagerform"" id=""ewpagerform"" class=""ewForm"">" & vbCrLf & "<table border=""0"" cellspacing=""0"" cellpadding=""0"" class=""ewPager"">" & vbCrLf & vbTab & "<tr>" & vbCrLf & vbTab & vbTab & "<td>" & vbCrLf)
                    ' The upper panel passes the same tests whenever this line runs, so Pager is
                    ' already set here and is reused rather than rebuilt.
                    If Agents_list.Pager Is Nothing Then Agents_list.Pager = New AspNetMaker9_Travel_System_Centralized.cPrevNextPager(Agents_list.StartRec, Agents_list.DisplayRecs, Agents_list.TotalRecs)
                    If Agents_list.Pager.RecordCount > 0 Then
                        __w.Write(vbCrLf & vbTab & "<table border=""0"" cellspacing=""0"" cellpadding=""0""><tr><td><span class=""aspnetmaker"">")
                        __w.Write(Language.Phrase("Page"))
                        __w.Write("&nbsp;</span></td>" & vbCrLf & "<!--first page button-->" & vbCrLf & vbTab)
                        If Agents_list.Pager.FirstButton.Enabled Then
                            __w.Write(vbCrLf & vbTab & "<td><a href=""")
                            __w.Write(Agents_list.PageUrl)
                            __w.Write("start=")
                            __w.Write(Agents_list.Pager.FirstButton.Start)
                            __w.Write("""><img src=""aspximages/first.gif"" alt=""")
                            __w.Write(Language.Phrase("PagerFirst"))
                            __w.Write(""" width=""16"" height=""16"" border=""0""></a></td>" & vbCrLf & vbTab)
                        Else
                            __w.Write(vbCrLf & vbTab & "<td><img src=""aspximages/firstdisab.gif"" alt=""")
                            __w.Write(Language.Phrase("PagerFirst"))
                            __w.Write(""" width=""16"" height=""16"" border=""0""></td>" & vbCrLf & vbTab)
                        End If
                        __w.Write(vbCrLf & "<!--previous page button-->" & vbCrLf & vbTab)
                        If Agents_list.Pager.PrevButton.Enabled Then
                            __w.Write(vbCrLf & vbTab & "<td><a href=""")
                            __w.Write(Agents_list.PageUrl)
                            __w.Write("start=")
                            __w.Write(Agents_list.Pager.PrevButton.Start)
                            __w.Write("""><img src=""aspximages/prev.gif"" alt=""")
                            __w.Write(Language.Phrase("PagerPrevious"))
                            __w.Write(""" width=""16"" height=""16"" border=""0""></a></td>" & vbCrLf & vbTab)
                        Else
                            __w.Write(vbCrLf & vbTab & "<td><img src=""aspximages/prevdisab.gif"" alt=""")
                            __w.Write(Language.Phrase("PagerPrevious"))
                            __w.Write(""" width=""16"" height=""16"" border=""0""></td>" & vbCrLf & vbTab)
                        End If
                        __w.Write(vbCrLf & "<!--current page number-->" & vbCrLf & vbTab & "<td><input type=""text"" name=""")
                        __w.Write("pageno")
                        __w.Write(""" id=""")
                        __w.Write("pageno")
                        __w.Write(""" value=""")
                        __w.Write(Agents_list.Pager.CurrentPage)
                        __w.Write(""" size=""4"" /></td>" & vbCrLf & "<!--next page button-->" & vbCrLf & vbTab)
                        If Agents_list.Pager.NextButton.Enabled Then
                            __w.Write(vbCrLf & vbTab & "<td><a href=""")
                            __w.Write(Agents_list.PageUrl)
                            __w.Write("start=")
                            __w.Write(Agents_list.Pager.NextButton.Start)
                            __w.Write("""><img src=""aspximages/next.gif"" alt=""")
                            __w.Write(Language.Phrase("PagerNext"))
                            __w.Write(""" width=""16"" height=""16"" border=""0""></a></td>" & vbCrLf & vbTab)
                        Else
                            __w.Write(vbCrLf & vbTab & "<td><img src=""aspximages/nextdisab.gif"" alt=""")
                            __w.Write(Language.Phrase("PagerNext"))
                            __w.Write(""" width=""16"" height=""16"" border=""0""></td>" & vbCrLf & vbTab)
                        End If
                        __w.Write(vbCrLf & "<!--last page button-->" & vbCrLf & vbTab)
                        If Agents_list.Pager.LastButton.Enabled Then
                            __w.Write(vbCrLf & vbTab & "<td><a href=""")
                            __w.Write(Agents_list.PageUrl)
                            __w.Write("start=")
                            __w.Write(Agents_list.Pager.LastButton.Start)
                            __w.Write("""><img src=""aspximages/last.gif"" alt=""")
                            __w.Write(Language.Phrase("PagerLast"))
                            __w.Write(""" width=""16"" height=""16"" border=""0""></a></td>" & vbTab & vbCrLf & vbTab)
                        Else
                            __w.Write(vbCrLf & vbTab & "<td><img src=""aspximages/lastdisab.gif"" alt=""")
                            __w.Write(Language.Phrase("PagerLast"))
                            __w.Write(""" width=""16"" height=""16"" border=""0""></td>" & vbCrLf & vbTab)
                        End If
                        __w.Write(vbCrLf & vbTab & "<td><span class=""aspnetmaker"">&nbsp;")
                        __w.Write(Language.Phrase("Of"))
                        __w.Write("&nbsp;")
                        __w.Write(Agents_list.Pager.PageCount)
                        __w.Write("</span></td>" & vbCrLf & vbTab & "</tr></table>" & vbCrLf & vbTab & "</td>" & vbTab & vbCrLf & vbTab & "<td>&nbsp;&nbsp;&nbsp;&nbsp;</td>" & vbCrLf & vbTab & "<td>" & vbCrLf & vbTab & "<span class=""aspnetmaker"">")
                        __w.Write(Language.Phrase("Record"))
                        __w.Write("&nbsp;")
                        __w.Write(Agents_list.Pager.FromIndex)
                        __w.Write("&nbsp;")
                        __w.Write(Language.Phrase("To"))
                        __w.Write("&nbsp;")
                        __w.Write(Agents_list.Pager.ToIndex)
                        __w.Write("&nbsp;")
                        __w.Write(Language.Phrase("Of"))
                        __w.Write("&nbsp;")
                        __w.Write(Agents_list.Pager.RecordCount)
                        __w.Write("</span>" & vbCrLf)
                    Else
                        If Security.CanList Then
                            If Agents_list.SearchWhere = "0=101" Then
                                __w.Write(vbCrLf & vbTab & "<span class=""aspnetmaker"">")
                                __w.Write(Language.Phrase("EnterSearchCriteria"))
                                __w.Write("</span>" & vbCrLf & vbTab)
                            Else
                                __w.Write(vbCrLf & vbTab & "<span class=""aspnetmaker"">")
                                __w.Write(Language.Phrase("NoRecord"))
                                __w.Write("</span>" & vbCrLf & vbTab)
                            End If
                        Else
                            __w.Write(vbCrLf & vbTab & "<span class=""aspnetmaker"">")
                            __w.Write(Language.Phrase("NoPermission"))
                            __w.Write("</span>" & vbCrLf & vbTab)
                        End If
                    End If
                    __w.Write(vbCrLf & vbTab & vbTab & "</td>" & vbCrLf)
                    ' This test repeats the enclosing TotalRecs check, so in the lower panel the
                    ' page-size selector is always written.
                    If Agents_list.TotalRecs > 0 Then
                        __w.Write(vbCrLf & vbTab & vbTab & "<td>&nbsp;&nbsp;&nbsp;&nbsp;</td>" & vbCrLf & vbTab & vbTab & "<td><table border=""0"" cellspacing=""0"" cellpadding=""0""><tr><td>")
                        __w.Write(Language.Phrase("RecordsPerPage"))
                        __w.Write("&nbsp;</td><td>" & vbCrLf & "<input type=""hidden"" id=""t"" name=""t"" value=""Agents"" />" & vbCrLf & "<select name=""")
                        __w.Write("RecPerPage")
                        __w.Write(""" id=""")
                        __w.Write("RecPerPage")
                        __w.Write(""" onchange=""this.form.submit();"" class=""aspnetmaker"">" & vbCrLf & "<option value=""20""")
                        If Agents_list.DisplayRecs = 20 Then __w.Write(" selected=""selected""")
                        __w.Write(">20</option>" & vbCrLf & "<option value=""50""")
                        If Agents_list.DisplayRecs = 50 Then __w.Write(" selected=""selected""")
                        __w.Write(">50</option>" & vbCrLf & "<option value=""100""")
                        If Agents_list.DisplayRecs = 100 Then __w.Write(" selected=""selected""")
                        __w.Write(">100</option>" & vbCrLf & "</select></td></tr></table>" & vbCrLf & vbTab & vbTab & "</td>" & vbCrLf)
                    End If
                    __w.Write(vbCrLf & vbTab & "</tr>" & vbCrLf & "</table>" & vbCrLf & "</form>" & vbCrLf)
                End If
                __w.Write(vbCrLf & "<div class=""aspnetmaker"">" & vbCrLf)
                ' The lower add link follows the same CanAdd rule as the upper one.
                If Security.CanAdd Then
                    __w.Write(vbCrLf & "<a class=""ewGridLink"" href=""")
                    __w.Write(Agents_list.AddUrl)
                    __w.Write(""">")
                    __w.Write(Language.Phrase("AddLink"))
                    __w.Write("</a>&nbsp;&nbsp;" & vbCrLf)
                End If
                __w.Write(vbCrLf & "</div>" & vbCrLf & "</div>" & vbCrLf)
            End If
        End If
        ' Closes the outer ewGrid table opened before the upper panel. It is written in every
        ' case.
        __w.Write(vbCrLf & "</td></tr></table>" & vbCrLf)
        ' The page footer is written next. For normal display only, the final static resource
        ' block follows it.
        Agents_list.ShowPageFooter()
        If AspNetMaker9_Travel_System_Centralized.ew_Empty(Agents.Export) Then Me.WriteUTF8ResourceString(__w, 14000, 457, True)
    End Sub

    ''' <summary>
    ''' Sets up the page before any request work: response code page, master page file, culture, and
    ''' the Content template whose builder hands rendering to __RenderContent. A single line-break
    ''' literal is then added as a direct child of the page.
    ''' </summary>
    <DebuggerNonUserCode()> _
    Private Sub __BuildControlTree(ByVal __ctrl As Agentslist)
        __ctrl.CodePage = 65001
        __ctrl.MasterPageFile = "masterpage.master"
        ' Culture is initialized before the content template is registered, and before any
        ' rendering that calls Language.Phrase.
        Me.InitializeCulture()
        Me.AddContentTemplate("Content", New CompiledTemplateBuilder(New BuildTemplateMethod(AddressOf __BuildControlContent)))
        Dim parser As IParserAccessor = __ctrl
        parser.AddParsedSubObject(New LiteralControl(vbCrLf))
    End Sub

    ''' <summary>
    ''' The string resource pointer is set before the control tree is built, so it is in place
    ''' before __RenderContent runs. The file dependencies are attached last, from the shared field
    ''' filled on the first construction.
    ''' </summary>
    <DebuggerNonUserCode()> _
    Protected Overrides Sub FrameworkInitialize()
        MyBase.FrameworkInitialize()
        Me.SetStringResourcePointer(__stringResource, 0)
        __BuildControlTree(Me)
        Me.AddWrappedFileDependencies(__fileDependencies)
    End Sub

    ''' <summary>
    ''' Returns a fixed hash value for this page type. It does not vary between instances or
    ''' requests.
    ''' </summary>
    <DebuggerNonUserCode()> _
    Public Overrides Function GetTypeHashCode() As Integer
        Return 2113560236
    End Function

    ''' <summary>
    ''' Passes the request straight to the base implementation with no handling of its own.
    ''' </summary>
    <DebuggerNonUserCode()> _
    Public Overrides Sub ProcessRequest(ByVal context As System.Web.HttpContext)
        MyBase.ProcessRequest(context)
    End Sub

End Class
End Namespace
