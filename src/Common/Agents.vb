Partial Public Class AspNetMaker9_Travel_System_Centralized

    ' Table Agents
    Public Class cAgents
        Inherits cTable

        ''' <summary>
        ''' One cField per column of Agents, each built in the constructor below, so none is Nothing
        ''' once New returns; the variable name and the column name agree for every field except
        ''' zEmail.
        ''' </summary>
        Public AgentID, AgentName_Unused, CountryID, Phone, Fax, zEmail, WebSite, HotLine, SenderEmail, SenderName, BCC, GoogleMap, Show, UserID_Add, Date_Add, UserID_Edit, Date_Edit As cField

        Public Sub New(ByVal page As AspNetMakerPage)
            ' The page argument is neither passed on nor kept, so the table object comes out the
            ' same whichever page builds it.
            MyBase.New("Agents", "Agents", "AgentID")
            AgentID = New cField(Me, "AgentID", "AgentID")
            AgentName_Unused = New cField(Me, "AgentName_Unused", "AgentName_Unused")
            CountryID = New cField(Me, "CountryID", "CountryID")
            Phone = New cField(Me, "Phone", "Phone")
            Fax = New cField(Me, "Fax", "Fax")
            ' The field is named zEmail, but the column name passed third is Email.
            zEmail = New cField(Me, "zEmail", "Email")
            WebSite = New cField(Me, "WebSite", "WebSite")
            HotLine = New cField(Me, "HotLine", "HotLine")
            SenderEmail = New cField(Me, "SenderEmail", "SenderEmail")
            SenderName = New cField(Me, "SenderName", "SenderName")
            BCC = New cField(Me, "BCC", "BCC")
            GoogleMap = New cField(Me, "GoogleMap", "GoogleMap")
            Show = New cField(Me, "Show", "Show")
            UserID_Add = New cField(Me, "UserID_Add", "UserID_Add")
            Date_Add = New cField(Me, "Date_Add", "Date_Add")
            UserID_Edit = New cField(Me, "UserID_Edit", "UserID_Edit")
            Date_Edit = New cField(Me, "Date_Edit", "Date_Edit")
        End Sub
    End Class

    ' Table Users (the sign-in users)
    Public Class cUsers
        Inherits cTable

        Public UserID As cField

        ''' <summary>
        ''' As in cAgents, the page argument is not used; only the UserID column gets a field here.
        ''' </summary>
        Public Sub New(ByVal page As AspNetMakerPage)
            MyBase.New("Users", "Users", "UserID")
            UserID = New cField(Me, "UserID", "UserID")
        End Sub
    End Class
End Class
