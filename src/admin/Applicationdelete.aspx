<%@ Page Language="VB" MasterPageFile="masterpage.master" AutoEventWireup="false" CodeFile="Applicationdelete.aspx.vb" Inherits="Applicationdelete" %>
<asp:Content ID="adminContent" ContentPlaceHolderID="Content" Runat="Server">
<script language="JavaScript" type="text/javascript">
<!--
var Application_delete = new ew_Form("Application_delete");
Application_delete.ValidateRequired = true; // uses JavaScript validation

// -->
</script>
<%
Application_delete.Recordset = Application_delete.LoadRecordset()

' Check if valid key
If Application_delete.TotalRecs <= 0 Then ' No key
    If (Not Application_delete.Recordset Is Nothing) Then
        Application_delete.Recordset.Close()
        Application_delete.Recordset.Dispose()
    End If
    Application_delete.Page_Terminate("Applicationlist.aspx") ' Return to list
End If
%>
<p class="aspnetmaker ewTitle"><%= Language.Phrase("Delete") %>&nbsp;<%= Language.Phrase("TblTypeTABLE") %><%= Application.TableCaption %></p>
<p class="aspnetmaker"><a href="<%= Application.ReturnUrl %>"><%= Language.Phrase("GoBack") %></a></p>
<%
Application_delete.ShowPageHeader()
Application_delete.ShowMessage()
%>
<form method="post">
<p />
<input type="hidden" name="t" id="t" value="Application" />
<input type="hidden" name="a_delete" id="a_delete" value="D" />
<% Dim key_mList As String
For Each key_m As Object In Application_delete.RecKeys
    If IsArray(key_m) Then ' ASPX array
        key_mList = String.Join(",", DirectCast(key_m, String())) ' Join as comma separated key
    Else
        key_mList = Convert.ToString(key_m)
    End If %>
<input type="hidden" name="key_m" id="key_m" value="<%= ew_HtmlEncode(key_mList) %>" />
<% Next %>
<table class="ewGrid"><tr><td class="ewGridContent">
<div class="ewGridMiddlePanel">
<table cellspacing="0" class="ewTable ewTableSeparate">
<%= Application.TableCustomInnerHtml %>
	<thead>
	<tr class="ewTableHeader">
		<td valign="top"><%= Application.ApplicationName.FldCaption %></td>
		<td valign="top"><%= Application.ApplicationName_EN.FldCaption %></td>
		<td valign="top"><%= Application.Show_About.FldCaption %></td>
		<td valign="top"><%= Application.Show_Terms.FldCaption %></td>
		<td valign="top"><%= Application.Show_FAQ.FldCaption %></td>
		<td valign="top"><%= Application.Show_The_Travel_System_Website.FldCaption %></td>
		<td valign="top"><%= Application.ViewsAR.FldCaption %></td>
		<td valign="top"><%= Application.ViewsEN.FldCaption %></td>
	</tr>
	</thead>
	<tbody>
<%
Application_delete.RecCnt = 0
Do While Application_delete.Recordset.Read
    Application_delete.RecCnt += 1

    ' Set row properties
    Application.ResetAttrs()
    Application.RowType = EW_ROWTYPE_VIEW ' View

    ' Get the field contents
    Application_delete.LoadRowValues(Application_delete.Recordset) ' Load row values

    ' Render row value
    Application_delete.RenderRow()
%>
	<tr<%= Application.RowAttributes %>>
		<td<%= Application.ApplicationName.CellAttributes %>>
<div<%= Application.ApplicationName.ViewAttributes %>><%= Application.ApplicationName.ListViewValue %></div>
</td>
		<td<%= Application.ApplicationName_EN.CellAttributes %>>
<div<%= Application.ApplicationName_EN.ViewAttributes %>><%= Application.ApplicationName_EN.ListViewValue %></div>
</td>
		<td<%= Application.Show_About.CellAttributes %>>
<% If Convert.ToString(Application.Show_About.CurrentValue) = "1" Then %>
<input type="checkbox" value="<%= Application.Show_About.ListViewValue %>" checked onclick="this.form.reset();" disabled="disabled" />
<% Else %>
<input type="checkbox" value="<%= Application.Show_About.ListViewValue %>" onclick="this.form.reset();" disabled="disabled" />
<% End If %>
</td>
		<td<%= Application.Show_Terms.CellAttributes %>>
<% If Convert.ToString(Application.Show_Terms.CurrentValue) = "1" Then %>
<input type="checkbox" value="<%= Application.Show_Terms.ListViewValue %>" checked onclick="this.form.reset();" disabled="disabled" />
<% Else %>
<input type="checkbox" value="<%= Application.Show_Terms.ListViewValue %>" onclick="this.form.reset();" disabled="disabled" />
<% End If %>
</td>
		<td<%= Application.Show_FAQ.CellAttributes %>>
<% If Convert.ToString(Application.Show_FAQ.CurrentValue) = "1" Then %>
<input type="checkbox" value="<%= Application.Show_FAQ.ListViewValue %>" checked onclick="this.form.reset();" disabled="disabled" />
<% Else %>
<input type="checkbox" value="<%= Application.Show_FAQ.ListViewValue %>" onclick="this.form.reset();" disabled="disabled" />
<% End If %>
</td>
		<td<%= Application.Show_The_Travel_System_Website.CellAttributes %>>
<% If Convert.ToString(Application.Show_The_Travel_System_Website.CurrentValue) = "1" Then %>
<input type="checkbox" value="<%= Application.Show_The_Travel_System_Website.ListViewValue %>" checked onclick="this.form.reset();" disabled="disabled" />
<% Else %>
<input type="checkbox" value="<%= Application.Show_The_Travel_System_Website.ListViewValue %>" onclick="this.form.reset();" disabled="disabled" />
<% End If %>
</td>
		<td<%= Application.ViewsAR.CellAttributes %>>
<div<%= Application.ViewsAR.ViewAttributes %>><%= Application.ViewsAR.ListViewValue %></div>
</td>
		<td<%= Application.ViewsEN.CellAttributes %>>
<div<%= Application.ViewsEN.ViewAttributes %>><%= Application.ViewsEN.ListViewValue %></div>
</td>
	</tr>
<%
Loop
Application_delete.Recordset.Close()
Application_delete.Recordset.Dispose()
%>
	</tbody>
</table>
</div>
</td></tr></table>
<p />
<input type="submit" name="Action" id="Action" value="<%= ew_BtnCaption(Language.Phrase("DeleteBtn")) %>" />
</form>
<% Application_delete.ShowPageFooter() %>
<script language="JavaScript" type="text/javascript">
<!--
// Write your table-specific startup script here
// document.write("page loaded");
//-->
</script>
</asp:Content>
