' The sign-in page: checks the user against Users, remembers the user when asked and returns
' to the URL saved before the sign-in (when there is none, Agentslist.aspx, or
' CompanyTermslist.aspx for a user who may not list the agents).
Partial Class login
    Inherits AspNetMaker9_Travel_System_Centralized

    Protected FailureMessage As String = ""

    Protected Sub Page_Load(ByVal sender As Object, ByVal e As System.EventArgs)
        Language = New cLanguage(Nothing)
        Conn = New cConnection
        Security = New cAdvancedSecurity(Nothing)
        ew_Header(False)
        If Request.HttpMethod <> "POST" Then Exit Sub
        Dim sUserName As String = ew_Post("username").Trim()
        Dim sPassword As String = ew_Post("password")
        If sUserName = "" Then
            FailureMessage = Language.Phrase("EnterUid")
        ElseIf sPassword = "" Then
            FailureMessage = Language.Phrase("EnterPwd")
        ElseIf Security.ValidateUser(sUserName, sPassword) Then
            ' Remembered for a year when asked; else a user remembered before is forgotten
            Security.SetAutoLogin(If(ew_Post("rememberme") <> "", 365, -1))
            Dim sLastUrl As String = Security.LastUrl
            ' With no saved URL, a user who may not list the agents starts at the company terms
            If sLastUrl = "" AndAlso (Security.TablePermission("Agents") And cAdvancedSecurity.AllowListBit) = 0 Then sLastUrl = "CompanyTermslist.aspx"
            Conn.Dispose()
            Response.Redirect(If(sLastUrl <> "", sLastUrl, "Agentslist.aspx"))
        Else
            FailureMessage = Language.Phrase("InvalidUidPwd")
        End If
    End Sub

    Protected Sub Page_Unload(ByVal sender As Object, ByVal e As System.EventArgs)
        If Conn IsNot Nothing Then Conn.Dispose()
    End Sub
End Class
