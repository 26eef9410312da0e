<%@ Page Language="VB" MasterPageFile="masterpage.master" AutoEventWireup="true" CodeFile="login.aspx.vb" Inherits="login" %>
<asp:Content ID="loginContent" ContentPlaceHolderID="Content" Runat="Server">
<p class="aspnetmaker ewTitle"><%= Language.Phrase("Login") %></p>
<% If FailureMessage <> "" Then %><p class="ewErrorMessage"><%= FailureMessage %></p><% End If %>
<form name="flogin" id="flogin" method="post" action="login.aspx">
<table class="ewTable">
	<tr><td><%= Language.Phrase("Username") %></td><td><input type="text" name="username" id="username" value="<%= ew_HtmlEncode(ew_Post("username")) %>" /></td></tr>
	<tr><td><%= Language.Phrase("Password") %></td><td><input type="password" name="password" id="password" /></td></tr>
	<tr><td>&nbsp;</td><td><label><input type="checkbox" name="rememberme" id="rememberme" value="a" /><%= Language.Phrase("RememberMe") %></label></td></tr>
</table>
<input type="submit" name="btnSubmit" id="btnSubmit" value="<%= ew_BtnCaption(Language.Phrase("Login")) %>" />
</form>
</asp:Content>
