<%@ Page Language="vb" Inherits = "CompanyBranchDictionaryedit" CodePage="65001" CodeFile="CompanyBranchDictionaryedit.aspx.vb" MasterPageFile="masterpage.master"  %>
<asp:Content ContentPlaceHolderID="Content" Runat="Server">
<script type="text/javascript">
<!--
var CompanyBranchDictionary_edit = new ew_Page("CompanyBranchDictionary_edit");
CompanyBranchDictionary_edit.PageID = "edit"; // Page ID
var EW_PAGE_ID = CompanyBranchDictionary_edit.PageID; // For backward compatibility

// Form object
var fCompanyBranchDictionaryedit = new ew_Form("fCompanyBranchDictionaryedit");

// Validate form
fCompanyBranchDictionaryedit.Validate = function() {
	if (!this.ValidateRequired)
		return true; // Ignore validation
	var infix = "";
	var elm, aelm, felm, form = this.Form;
		elm = fobj.elements["x" + infix + "_LanguageID"];
		if (elm && !ew_HasValue(elm))
			return ew_OnError(this, elm, ewLanguage.Phrase("EnterRequiredField") + " - <%= ew_JsEncode2(CompanyBranchDictionary.LanguageID.FldCaption) %>");
		elm = fobj.elements["x" + infix + "_zName"];
		if (elm && !ew_HasValue(elm))
			return ew_OnError(this, elm, ewLanguage.Phrase("EnterRequiredField") + " - <%= ew_JsEncode2(CompanyBranchDictionary.zName.FldCaption) %>");
		elm = fobj.elements["x" + infix + "_Address"];
		if (elm && !ew_HasValue(elm))
			return ew_OnError(this, elm, ewLanguage.Phrase("EnterRequiredField") + " - <%= ew_JsEncode2(CompanyBranchDictionary.Address.FldCaption) %>");

	// Call Form Custom Validate event
	if (!this.Form_CustomValidate(fobj))
		return false;
	return true;
}

// Form_CustomValidate event
fCompanyBranchDictionaryedit.Form_CustomValidate = 
 function(fobj) { // DO NOT CHANGE THIS LINE!

 	// Your custom validation code here, return false if invalid. 
 	return true;
 }
CompanyBranchDictionary_edit.ValidateRequired = true; // uses JavaScript validation
//-->
</script>

<p><span class="aspnetmaker"><%= Language.Phrase("Edit") %>&nbsp;<%= Language.Phrase("TblTypeTABLE") %><%= CompanyBranchDictionary.TableCaption %></p>
<p class="aspnetmaker"><a href="<%= CompanyBranchDictionary.ReturnUrl %>"><%= Language.Phrase("GoBack") %></a></p>
<% CompanyBranchDictionary_edit.ShowPageHeader() %>
<% CompanyBranchDictionary_edit.ShowMessage() %>
<form name="fCompanyBranchDictionaryedit" id="fCompanyBranchDictionaryedit" action="<%= ew_CurrentPage() %>" method="post">
<br>
<input type="hidden" name="a_edit" id="a_edit" value="U" />
<div class="ewTableResponsive">
<table id="tbl_CompanyBranchDictionaryedit" border="0" cellspacing="0" cellpadding="4" class="ewTable">
<% If CompanyBranchDictionary.DictionaryID.Visible Then ' DictionaryID %>
	<tr id="r_DictionaryID"<%= CompanyBranchDictionary.RowAttributes %>>
		<td class="ewTableHeader"><%= CompanyBranchDictionary.DictionaryID.FldCaption() %></td>
		<td<%= CompanyBranchDictionary.DictionaryID.CellAttributes %>><span id="el_DictionaryID">
<div<%= CompanyBranchDictionary.DictionaryID.ViewAttributes %>><%= CompanyBranchDictionary.DictionaryID.EditValue %></div>
<input type="hidden" name="x_DictionaryID" id="x_DictionaryID" value="<%= ew_HtmlEncode(CompanyBranchDictionary.DictionaryID.CurrentValue) %>" />
</span><%= CompanyBranchDictionary.DictionaryID.CustomMsg %></td>
	</tr>
<% End If %>
<% If ew_NotEmpty(CompanyBranchDictionary.BranchID.SessionValue) Then %>
<input type="hidden" id="x_BranchID" name="x_BranchID" value="<%= ew_HtmlEncode(CompanyBranchDictionary.BranchID.CurrentValue) %>">
<% Else %>
<input type="hidden" name="x_BranchID" id="x_BranchID" value="<%= ew_HtmlEncode(CompanyBranchDictionary.BranchID.CurrentValue) %>" />
<% End If %>
<% If CompanyBranchDictionary.LanguageID.Visible Then ' LanguageID %>
	<tr id="r_LanguageID"<%= CompanyBranchDictionary.RowAttributes %>>
		<td class="ewTableHeader"><%= CompanyBranchDictionary.LanguageID.FldCaption() %><%= Language.Phrase("FieldRequiredIndicator") %></td>
		<td<%= CompanyBranchDictionary.LanguageID.CellAttributes %>><span id="el_LanguageID">
<select id="x_LanguageID" name="x_LanguageID"<%= CompanyBranchDictionary.LanguageID.EditAttributes %>>
<%
emptywrk = True
If ew_IsArrayList(CompanyBranchDictionary.LanguageID.EditValue) Then
	alwrk = CompanyBranchDictionary.LanguageID.EditValue
	For wrkcntr As Integer = 0 To alwrk.Count - 1
		odwrk = CType(alwrk(wrkcntr), System.Collections.Specialized.OrderedDictionary)
		If ew_SameStr(odwrk(0), CompanyBranchDictionary.LanguageID.CurrentValue) Then
			selwrk = " selected=""selected"""
			emptywrk = False
		Else
			selwrk = ""
		End If
%>
<option value="<%= ew_HtmlEncode(odwrk(0)) %>"<%= selwrk %>>
<%= odwrk(1) %>
</option>
<%
	Next
End If
%>
</select>
</span><%= CompanyBranchDictionary.LanguageID.CustomMsg %></td>
	</tr>
<% End If %>
<% If CompanyBranchDictionary.zName.Visible Then ' zName %>
	<tr id="r_zName"<%= CompanyBranchDictionary.RowAttributes %>>
		<td class="ewTableHeader"><%= CompanyBranchDictionary.zName.FldCaption() %><%= Language.Phrase("FieldRequiredIndicator") %></td>
		<td<%= CompanyBranchDictionary.zName.CellAttributes %>><span id="el_zName">
<textarea name="x_zName" id="x_zName" cols="35" rows="4"<%= CompanyBranchDictionary.zName.EditAttributes %>><%= CompanyBranchDictionary.zName.EditValue %></textarea>
</span><%= CompanyBranchDictionary.zName.CustomMsg %></td>
	</tr>
<% End If %>
<% If CompanyBranchDictionary.Address.Visible Then ' Address %>
	<tr id="r_Address"<%= CompanyBranchDictionary.RowAttributes %>>
		<td class="ewTableHeader"><%= CompanyBranchDictionary.Address.FldCaption() %><%= Language.Phrase("FieldRequiredIndicator") %></td>
		<td<%= CompanyBranchDictionary.Address.CellAttributes %>><span id="el_Address">
<textarea name="x_Address" id="x_Address" cols="35" rows="4"<%= CompanyBranchDictionary.Address.EditAttributes %>><%= CompanyBranchDictionary.Address.EditValue %></textarea>
</span><%= CompanyBranchDictionary.Address.CustomMsg %></td>
	</tr>
<% End If %>
</table>
</div>
</td></tr></table>
<p />
<input type="submit" name="btnAction" id="btnAction" value="<%= ew_BtnCaption(Language.Phrase("EditBtn")) %>" />
</form>
<% CompanyBranchDictionary_edit.ShowPageFooter() %>
<script language="JavaScript" type="text/javascript">
<!--
// Write your table-specific startup script here
// document.write("page loaded");
//-->
</script>
</asp:Content>
