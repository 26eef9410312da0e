<%@ Page ClassName="CompanyTermsDictionarygrid" Language="vb" CodeFile="CompanyTermsDictionarygrid.aspx.vb" Inherits="CompanyTermsDictionarygrid" CodePage="65001" EnableSessionState="True" %>
<p class="aspnetmaker ewTitle" style="white-space: nowrap;"><%= Language.Phrase("TblTypeTABLE") %><%= CompanyTermsDictionary.TableCaption %></p>
<table cellspacing="0" class="ewGrid"><tr><td class="ewGridContent">
<div id="gmp_CompanyTermsDictionary" class="ewGridMiddlePanel">
<table cellspacing="0" class="ewTable ewTableSeparate">
<thead><!-- Table header -->
	<tr class="ewTableHeader">
<% If CompanyTermsDictionary.LanguageID.Visible Then ' LanguageID %>
		<td><%= CompanyTermsDictionary.LanguageID.FldCaption %></td>
<% End If %>
<% If CompanyTermsDictionary.Terms.Visible Then ' Terms %>
		<td><%= CompanyTermsDictionary.Terms.FldCaption %></td>
<% End If %>
	</tr>
</thead>
<tbody><!-- Table body -->
<%
CompanyTermsDictionary_grid.RowCnt = 0
Do While CompanyTermsDictionary_grid.NextRow()
	CompanyTermsDictionary.RowType = EW_ROWTYPE_EDIT
	CompanyTermsDictionary.ResetAttrs
	CompanyTermsDictionary_grid.RenderRow()
	Dim sPrefix As String = "x" & CompanyTermsDictionary_grid.RowCnt
%>
	<tr<%= CompanyTermsDictionary.RowAttributes %>>
	<% If CompanyTermsDictionary.LanguageID.Visible Then ' LanguageID %>
		<td<%= CompanyTermsDictionary.LanguageID.CellAttributes %>><span id="el<%= CompanyTermsDictionary_grid.RowCnt %>_LanguageID">
<div<%= CompanyTermsDictionary.LanguageID.ViewAttributes %>><%= CompanyTermsDictionary.LanguageID.ViewValue %></div>
<input type="hidden" name="<%= sPrefix %>_LanguageID" id="<%= sPrefix %>_LanguageID" value="<%= ew_HtmlEncode(CompanyTermsDictionary.LanguageID.CurrentValue) %>" />
</span></td>
	<% End If %>
	<% If CompanyTermsDictionary.Terms.Visible Then ' Terms %>
		<td<%= CompanyTermsDictionary.Terms.CellAttributes %>><span id="el<%= CompanyTermsDictionary_grid.RowCnt %>_Terms">
<textarea name="<%= sPrefix %>_Terms" id="<%= sPrefix %>_Terms" cols="35" rows="4"<%= CompanyTermsDictionary.Terms.EditAttributes %>><%= CompanyTermsDictionary.Terms.EditValue %></textarea>
<input type="hidden" name="<%= sPrefix %>_CompanyTermsDictionaryID" id="<%= sPrefix %>_CompanyTermsDictionaryID" value="<%= ew_HtmlEncode(CompanyTermsDictionary.CompanyTermsDictionaryID.CurrentValue) %>" />
</span><%= CompanyTermsDictionary.Terms.CustomMsg %></td>
	<% End If %>
	</tr>
<%
Loop
%>
</tbody>
</table>
<input type="hidden" name="key_count" id="key_count" value="<%= CompanyTermsDictionary_grid.RowCnt %>" />
</div>
</td></tr></table>
