' The master page of the admin pages; the printer-friendly export (export=print) leaves out
' the scripts and the header.
Partial Class masterpage
    Inherits System.Web.UI.MasterPage

    Protected ReadOnly Property IsPrint() As Boolean
        Get
            Return AspNetMaker9_Travel_System_Centralized.gsExport = "print"
        End Get
    End Property

    Protected ReadOnly Property UserName() As String
        Get
            Return Convert.ToString(Session(AspNetMaker9_Travel_System_Centralized.EW_SESSION_PREFIX & "UserName"))
        End Get
    End Property
End Class
