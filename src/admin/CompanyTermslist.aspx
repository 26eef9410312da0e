<%@ Page ClassName="CompanyTermslist" Language="vb" MasterPageFile="masterpage.master" CodeFile="CompanyTermslist.aspx.vb" Inherits="CompanyTermslist" CodePage="65001" EnableSessionState="True" %>
<asp:Content ID="content" ContentPlaceHolderID="Content" runat="server">
<% If ew_Empty(CompanyTerms.Export) Then %>
<script type="text/javascript">
<!--
var CompanyTerms_list = new ew_Page("CompanyTerms_list");

// page properties
CompanyTerms_list.PageID = "list"; // page ID
var EW_PAGE_ID = CompanyTerms_list.PageID; // for backward compatibility

// extend page with ValidateForm function
CompanyTerms_list.ValidateForm = function(fobj) {
	return true;
}

// extend page with FormCustomError function
CompanyTerms_list.FormCustomError = function(fobj) {
	return true;
}

CompanyTerms_list.ValidateRequired = true; // uses JavaScript validation

//-->
</script>
<% End If %>
<% If Not ew_Empty(CompanyTerms.Export) Then %>
<% If CompanyTerms.Export = "print" Then %>
<% End If %>
<% End If %>
<%
CompanyTerms_list.Recordset = CompanyTerms_list.LoadRecordset
CompanyTerms_list.StartRec = 1
If CompanyTerms_list.DisplayRecs <= 0 Then ' Display all records
	CompanyTerms_list.DisplayRecs = CompanyTerms_list.TotalRecs
End If
If Not (CompanyTerms.ExportAll AndAlso ew_NotEmpty(CompanyTerms.Export)) Then
    CompanyTerms_list.SetUpStartRec ' Set up start record position
End If
%>
<p class="aspnetmaker ewTitle" style="white-space: nowrap;"><%= Language.Phrase("TblTypeTABLE") %><%= CompanyTerms.TableCaption %>
&nbsp;&nbsp;<% CompanyTerms_list.ExportOptions.Render("body") %>
</p>
<% CompanyTerms_list.ShowPageHeader() %>
<% CompanyTerms_list.ShowMessage() %>
<br />
<table cellspacing="0" class="ewGrid"><tr><td class="ewGridContent">
<% If ew_Empty(CompanyTerms.Export) Then ' Non-printer friendly view %>
<div class="ewGridUpperPanel">
<% If CompanyTerms.CurrentAction <> "gridadd" AndAlso CompanyTerms.CurrentAction <> "gridedit" Then %>
<form name="ewpagerform" id="ewpagerform" class="ewForm">
<table border="0" cellspacing="0" cellpadding="0" class="ewPager">
	<tr>
		<td>
<% If CompanyTerms_list.Pager Is Nothing Then _
		    CompanyTerms_list.Pager = New cPrevNextPager(CompanyTerms_list.StartRec, CompanyTerms_list.DisplayRecs, CompanyTerms_list.TotalRecs) %>
<% If CompanyTerms_list.Pager.RecordCount > 0 Then %>
	<table border="0" cellspacing="0" cellpadding="0"><tr><td><span class="aspnetmaker"><%= Language.Phrase("Page") %>&nbsp;</span></td>
<!--first page button-->
	<% If CompanyTerms_list.Pager.FirstButton.Enabled Then %>
	<td><a href="<%= CompanyTerms_list.PageUrl%>start=<%= CompanyTerms_list.Pager.FirstButton.Start %>"><img src="aspximages/first.gif" alt="<%= Language.Phrase("PagerFirst") %>" width="16" height="16" border="0"></a></td>
	<% Else %>
	<td><img src="aspximages/firstdisab.gif" alt="<%= Language.Phrase("PagerFirst") %>" width="16" height="16" border="0"></td>
	<% End If %>
<!--previous page button-->
	<% If CompanyTerms_list.Pager.PrevButton.Enabled Then %>
	<td><a href="<%= CompanyTerms_list.PageUrl%>start=<%= CompanyTerms_list.Pager.PrevButton.Start %>"><img src="aspximages/prev.gif" alt="<%= Language.Phrase("PagerPrevious") %>" width="16" height="16" border="0"></a></td>
	<% Else %>
	<td><img src="aspximages/prevdisab.gif" alt="<%= Language.Phrase("PagerPrevious") %>" width="16" height="16" border="0"></td>
	<% End If %>
<!--current page number-->
	<td><input type="text" name="<%= "pageno" %>" id="<%= "pageno" %>" value="<%= CompanyTerms_list.Pager.CurrentPage %>" size="4" /></td>
<!--next page button-->
	<% If CompanyTerms_list.Pager.NextButton.Enabled Then %>
	<td><a href="<%= CompanyTerms_list.PageUrl%>start=<%= CompanyTerms_list.Pager.NextButton.Start %>"><img src="aspximages/next.gif" alt="<%= Language.Phrase("PagerNext") %>" width="16" height="16" border="0"></a></td>
	<% Else %>
	<td><img src="aspximages/nextdisab.gif" alt="<%= Language.Phrase("PagerNext") %>" width="16" height="16" border="0"></td>
	<% End If %>
<!--last page button-->
	<% If CompanyTerms_list.Pager.LastButton.Enabled Then %>
	<td><a href="<%= CompanyTerms_list.PageUrl%>start=<%= CompanyTerms_list.Pager.LastButton.Start %>"><img src="aspximages/last.gif" alt="<%= Language.Phrase("PagerLast") %>" width="16" height="16" border="0"></a></td>	
	<% Else %>
	<td><img src="aspximages/lastdisab.gif" alt="<%= Language.Phrase("PagerLast") %>" width="16" height="16" border="0"></td>
	<% End If %>
	<td><span class="aspnetmaker">&nbsp;<%= Language.Phrase("Of") %>&nbsp;<%= CompanyTerms_list.Pager.PageCount %></span></td>
	</tr></table>
	</td>	
	<td>&nbsp;&nbsp;&nbsp;&nbsp;</td>
	<td>
	<span class="aspnetmaker"><%= Language.Phrase("Record") %>&nbsp;<%= CompanyTerms_list.Pager.FromIndex %>&nbsp;<%= Language.Phrase("To") %>&nbsp;<%= CompanyTerms_list.Pager.ToIndex %>&nbsp;<%= Language.Phrase("Of") %>&nbsp;<%= CompanyTerms_list.Pager.RecordCount %></span>
<% Else %>
	<% If Security.CanList Then %>
	<% If CompanyTerms_list.SearchWhere = "0=101" Then %>
	<span class="aspnetmaker"><%= Language.Phrase("EnterSearchCriteria") %></span>
	<% Else %>
	<span class="aspnetmaker"><%= Language.Phrase("NoRecord") %></span>
	<% End If %>
	<% Else %>
	<span class="aspnetmaker"><%= Language.Phrase("NoPermission") %></span>
	<% End If %>
<% End If %>
		</td>
<% If CompanyTerms_list.TotalRecs > 0 Then %>
		<td>&nbsp;&nbsp;&nbsp;&nbsp;</td>
		<td><table border="0" cellspacing="0" cellpadding="0"><tr><td><%= Language.Phrase("RecordsPerPage")%>&nbsp;</td><td>
<input type="hidden" id="t" name="t" value="CompanyTerms" />
<select name="<%= "RecPerPage" %>" id="<%= "RecPerPage" %>" onchange="this.form.submit();" class="aspnetmaker">
<option value="20"<% If CompanyTerms_list.DisplayRecs = 20 Then %> selected="selected"<% End If %>>20</option>
<option value="50"<% If CompanyTerms_list.DisplayRecs = 50 Then %> selected="selected"<% End If %>>50</option>
<option value="100"<% If CompanyTerms_list.DisplayRecs = 100 Then %> selected="selected"<% End If %>>100</option>
</select></td></tr></table>
		</td>
<% End If %>
	</tr>
</table>
</form>
<% End If %>
<div class="aspnetmaker">
<% If Security.CanAdd Then %>
<a class="ewGridLink" href="<%= CompanyTerms_list.AddUrl %>"><%= Language.Phrase("AddLink") %></a>&nbsp;&nbsp;
<% If CompanyTermsDictionary.DetailAdd AndAlso Security.AllowAdd("CompanyTermsDictionary") Then %>
<a class="ewGridLink" href="<%= CompanyTerms.AddUrl & "?showdetail=CompanyTermsDictionary" %>"><%= Language.Phrase("AddLink") %>&nbsp;<%= CompanyTerms.TableCaption %>/<%= CompanyTermsDictionary.TableCaption %></a>&nbsp;&nbsp;
<% End If %>
<% End If %>
</div>
</div>
<% End If %>
<form name="fCompanyTermslist" id="fCompanyTermslist" class="ewForm" method="post">
<input type="hidden" name="t" id="t" value="CompanyTerms" />
<div id="gmp_CompanyTerms" class="ewGridMiddlePanel">
<% If CompanyTerms_list.TotalRecs > 0 Then %>
<table cellspacing="0" data-rowhighlightclass="ewTableHighlightRow" data-rowselectclass="ewTableSelectRow" data-roweditclass="ewTableEditRow" class="ewTable ewTableSeparate">
<%= CompanyTerms.TableCustomInnerHtml %>
<thead><!-- Table header -->
	<tr class="ewTableHeader">
<% CompanyTerms_list.RenderListOptions() %>
<% ' Render list options (header, left)
CompanyTerms_list.ListOptions.Render("header", "left")
%>
<% If CompanyTerms.CompanyID.Visible Then ' CompanyID %>
<% If CompanyTerms.SortUrl(CompanyTerms.CompanyID) = "" Then %>
		<td><%= CompanyTerms.CompanyID.FldCaption %></td>
	<% Else %>
		<td><div class="ewPointer" onmousedown="ew_Sort(event,'<%= CompanyTerms.SortUrl(CompanyTerms.CompanyID) %>',1);">
			<table cellspacing="0" class="ewTableHeaderBtn"><thead><tr><td><%= CompanyTerms.CompanyID.FldCaption %></td><td style="width: 10px;"><% If CompanyTerms.CompanyID.Sort = "ASC" Then %><img src="aspximages/sortup.gif" width="10" height="9" border="0"><% ElseIf CompanyTerms.CompanyID.Sort = "DESC" Then %><img src="aspximages/sortdown.gif" width="10" height="9" border="0"><% End If %></td></tr></thead></table>
		</div></td>
	<% End If %>
<% End If %>
<% If CompanyTerms.Name_Unused.Visible Then ' Name_Unused %>
<% If CompanyTerms.SortUrl(CompanyTerms.Name_Unused) = "" Then %>
		<td><%= CompanyTerms.Name_Unused.FldCaption %></td>
	<% Else %>
		<td><div class="ewPointer" onmousedown="ew_Sort(event,'<%= CompanyTerms.SortUrl(CompanyTerms.Name_Unused) %>',1);">
			<table cellspacing="0" class="ewTableHeaderBtn"><thead><tr><td><%= CompanyTerms.Name_Unused.FldCaption %></td><td style="width: 10px;"><% If CompanyTerms.Name_Unused.Sort = "ASC" Then %><img src="aspximages/sortup.gif" width="10" height="9" border="0"><% ElseIf CompanyTerms.Name_Unused.Sort = "DESC" Then %><img src="aspximages/sortdown.gif" width="10" height="9" border="0"><% End If %></td></tr></thead></table>
		</div></td>
	<% End If %>
<% End If %>
<% ' Render list options (header, right)
CompanyTerms_list.ListOptions.Render("header", "right")
%>
	</tr>
</thead>
<tbody><!-- Table body -->
<%
If CompanyTerms.ExportAll AndAlso ew_NotEmpty(CompanyTerms.Export) Then
    CompanyTerms_list.StopRec = CompanyTerms_list.TotalRecs
Else
    ' Set the last record to display
    If CompanyTerms_list.TotalRecs > CompanyTerms_list.StartRec + CompanyTerms_list.DisplayRecs - 1 Then
        CompanyTerms_list.StopRec = CompanyTerms_list.StartRec + CompanyTerms_list.DisplayRecs - 1
    Else
        CompanyTerms_list.StopRec = CompanyTerms_list.TotalRecs
    End If
End If

If Not CompanyTerms_list.Recordset Is Nothing AndAlso CompanyTerms_list.Recordset.HasRows Then
	For i As Integer = 1 To CompanyTerms_list.StartRec - 1
		If CompanyTerms_list.Recordset.Read() Then
			CompanyTerms_list.RecCnt = CompanyTerms_list.RecCnt + 1
		End If
	Next
ElseIf Not CompanyTerms.AllowAddDeleteRow AndAlso CompanyTerms_list.StopRec = 0 Then
	CompanyTerms_list.StopRec = CompanyTerms.GridAddRowCount
End If

' Initialize aggregate
CompanyTerms.RowType = EW_ROWTYPE_AGGREGATEINIT
CompanyTerms.ResetAttrs
CompanyTerms_list.RenderRow()
CompanyTerms_list.RowCnt = 0
Dim eof As Boolean = False
Do While CompanyTerms_list.RecCnt < CompanyTerms_list.StopRec
	If CompanyTerms.CurrentAction <> "gridadd" AndAlso Not eof Then
		eof = Not CompanyTerms_list.Recordset.Read()
	End If
	CompanyTerms_list.RecCnt = CompanyTerms_list.RecCnt + 1
	If CompanyTerms_list.RecCnt >= CompanyTerms_list.StartRec Then
		CompanyTerms_list.RowCnt = CompanyTerms_list.RowCnt + 1
		CompanyTerms_list.KeyCount = ew_ConvertToInt(CompanyTerms_list.RowIndex)

		' Init row class and style
		CompanyTerms.ResetAttrs
		CompanyTerms.CssClass = ""
		If CompanyTerms.CurrentAction = "gridadd" Then
		Else
			CompanyTerms_list.LoadRowValues(CompanyTerms_list.Recordset) ' Load row values
		End If
		CompanyTerms.RowType = EW_ROWTYPE_VIEW
        ew_SetAttr(CompanyTerms.RowAttrs, New String(,) { _
            {"onmouseover", "ew_MouseOver(event, this);"}, _
            {"onmouseout", "ew_MouseOut(event, this);"}, _
            {"onclick", "ew_Click(event, this);"}})

		' Render row
		CompanyTerms_list.RenderRow()

		' Render list options
		CompanyTerms_list.RenderListOptions()
%>
	<tr<%= CompanyTerms.RowAttributes %>>
<% ' Render list options (body, left)
CompanyTerms_list.ListOptions.Render("body", "left")
%>
	<% If CompanyTerms.CompanyID.Visible Then ' CompanyID %>
		<td<%= CompanyTerms.CompanyID.CellAttributes %>>
<div<%= CompanyTerms.CompanyID.ViewAttributes %>><%= CompanyTerms.CompanyID.ListViewValue %></div>
<a name="<%= CompanyTerms_list.PageObjName & "_row_" & CompanyTerms_list.RowCnt %>" id="<%= CompanyTerms_list.PageObjName & "_row_" & CompanyTerms_list.RowCnt %>"></a></td>
	<% End If %>
	<% If CompanyTerms.Name_Unused.Visible Then ' Name_Unused %>
		<td<%= CompanyTerms.Name_Unused.CellAttributes %>>
<div<%= CompanyTerms.Name_Unused.ViewAttributes %>><%= CompanyTerms.Name_Unused.ListViewValue %></div>
</td>
	<% End If %>
<% ' Render list options (body, right)
CompanyTerms_list.ListOptions.Render("body", "right")
%>
	</tr>
<%
	End If
Loop
%>
</tbody>
</table>
<% End If %>
</div>
</form>
<% If CompanyTerms_list.Recordset IsNot Nothing Then
	CompanyTerms_list.Recordset.Close()
	CompanyTerms_list.Recordset.Dispose()
End If
%>
<% If CompanyTerms_list.TotalRecs > 0 Then %>
<% If ew_Empty(CompanyTerms.Export) Then ' Non-printer friendly view %>
<div class="ewGridLowerPanel">
<% If CompanyTerms.CurrentAction <> "gridadd" AndAlso CompanyTerms.CurrentAction <> "gridedit" Then %>
<form name="ewpagerform" id="ewpagerform" class="ewForm">
<table border="0" cellspacing="0" cellpadding="0" class="ewPager">
	<tr>
		<td>
<% If CompanyTerms_list.Pager Is Nothing Then _
		    CompanyTerms_list.Pager = New cPrevNextPager(CompanyTerms_list.StartRec, CompanyTerms_list.DisplayRecs, CompanyTerms_list.TotalRecs) %>
<% If CompanyTerms_list.Pager.RecordCount > 0 Then %>
	<table border="0" cellspacing="0" cellpadding="0"><tr><td><span class="aspnetmaker"><%= Language.Phrase("Page") %>&nbsp;</span></td>
<!--first page button-->
	<% If CompanyTerms_list.Pager.FirstButton.Enabled Then %>
	<td><a href="<%= CompanyTerms_list.PageUrl%>start=<%= CompanyTerms_list.Pager.FirstButton.Start %>"><img src="aspximages/first.gif" alt="<%= Language.Phrase("PagerFirst") %>" width="16" height="16" border="0"></a></td>
	<% Else %>
	<td><img src="aspximages/firstdisab.gif" alt="<%= Language.Phrase("PagerFirst") %>" width="16" height="16" border="0"></td>
	<% End If %>
<!--previous page button-->
	<% If CompanyTerms_list.Pager.PrevButton.Enabled Then %>
	<td><a href="<%= CompanyTerms_list.PageUrl%>start=<%= CompanyTerms_list.Pager.PrevButton.Start %>"><img src="aspximages/prev.gif" alt="<%= Language.Phrase("PagerPrevious") %>" width="16" height="16" border="0"></a></td>
	<% Else %>
	<td><img src="aspximages/prevdisab.gif" alt="<%= Language.Phrase("PagerPrevious") %>" width="16" height="16" border="0"></td>
	<% End If %>
<!--current page number-->
	<td><input type="text" name="<%= "pageno" %>" id="<%= "pageno" %>" value="<%= CompanyTerms_list.Pager.CurrentPage %>" size="4" /></td>
<!--next page button-->
	<% If CompanyTerms_list.Pager.NextButton.Enabled Then %>
	<td><a href="<%= CompanyTerms_list.PageUrl%>start=<%= CompanyTerms_list.Pager.NextButton.Start %>"><img src="aspximages/next.gif" alt="<%= Language.Phrase("PagerNext") %>" width="16" height="16" border="0"></a></td>
	<% Else %>
	<td><img src="aspximages/nextdisab.gif" alt="<%= Language.Phrase("PagerNext") %>" width="16" height="16" border="0"></td>
	<% End If %>
<!--last page button-->
	<% If CompanyTerms_list.Pager.LastButton.Enabled Then %>
	<td><a href="<%= CompanyTerms_list.PageUrl%>start=<%= CompanyTerms_list.Pager.LastButton.Start %>"><img src="aspximages/last.gif" alt="<%= Language.Phrase("PagerLast") %>" width="16" height="16" border="0"></a></td>	
	<% Else %>
	<td><img src="aspximages/lastdisab.gif" alt="<%= Language.Phrase("PagerLast") %>" width="16" height="16" border="0"></td>
	<% End If %>
	<td><span class="aspnetmaker">&nbsp;<%= Language.Phrase("Of") %>&nbsp;<%= CompanyTerms_list.Pager.PageCount %></span></td>
	</tr></table>
	</td>	
	<td>&nbsp;&nbsp;&nbsp;&nbsp;</td>
	<td>
	<span class="aspnetmaker"><%= Language.Phrase("Record") %>&nbsp;<%= CompanyTerms_list.Pager.FromIndex %>&nbsp;<%= Language.Phrase("To") %>&nbsp;<%= CompanyTerms_list.Pager.ToIndex %>&nbsp;<%= Language.Phrase("Of") %>&nbsp;<%= CompanyTerms_list.Pager.RecordCount %></span>
<% Else %>
	<% If Security.CanList Then %>
	<% If CompanyTerms_list.SearchWhere = "0=101" Then %>
	<span class="aspnetmaker"><%= Language.Phrase("EnterSearchCriteria") %></span>
	<% Else %>
	<span class="aspnetmaker"><%= Language.Phrase("NoRecord") %></span>
	<% End If %>
	<% Else %>
	<span class="aspnetmaker"><%= Language.Phrase("NoPermission") %></span>
	<% End If %>
<% End If %>
		</td>
<% If CompanyTerms_list.TotalRecs > 0 Then %>
		<td>&nbsp;&nbsp;&nbsp;&nbsp;</td>
		<td><table border="0" cellspacing="0" cellpadding="0"><tr><td><%= Language.Phrase("RecordsPerPage")%>&nbsp;</td><td>
<input type="hidden" id="t" name="t" value="CompanyTerms" />
<select name="<%= "RecPerPage" %>" id="<%= "RecPerPage" %>" onchange="this.form.submit();" class="aspnetmaker">
<option value="20"<% If CompanyTerms_list.DisplayRecs = 20 Then %> selected="selected"<% End If %>>20</option>
<option value="50"<% If CompanyTerms_list.DisplayRecs = 50 Then %> selected="selected"<% End If %>>50</option>
<option value="100"<% If CompanyTerms_list.DisplayRecs = 100 Then %> selected="selected"<% End If %>>100</option>
</select></td></tr></table>
		</td>
<% End If %>
	</tr>
</table>
</form>
<% End If %>
<div class="aspnetmaker">
<% If Security.CanAdd Then %>
<a class="ewGridLink" href="<%= CompanyTerms_list.AddUrl %>"><%= Language.Phrase("AddLink") %></a>&nbsp;&nbsp;
<% If CompanyTermsDictionary.DetailAdd AndAlso Security.AllowAdd("CompanyTermsDictionary") Then %>
<a class="ewGridLink" href="<%= CompanyTerms.AddUrl & "?showdetail=CompanyTermsDictionary" %>"><%= Language.Phrase("AddLink") %>&nbsp;<%= CompanyTerms.TableCaption %>/<%= CompanyTermsDictionary.TableCaption %></a>&nbsp;&nbsp;
<% End If %>
<% End If %>
</div>
</div>
<% End If %>
<% End If %>
</td></tr></table>
<% If CompanyTerms.Export = "" AndAlso CompanyTerms.CurrentAction = "" Then %>
<% End If %>
<% CompanyTerms_list.ShowPageFooter() %>
<% If ew_Empty(CompanyTerms.Export) Then %>
<% End If %>
</asp:Content>
