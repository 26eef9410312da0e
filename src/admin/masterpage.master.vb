' The master page of the admin pages; the printer-friendly export (export=print) leaves out
' the scripts and the header.
Partial Class masterpage
    Inherits System.Web.UI.MasterPage

    Protected ReadOnly Property IsPrint() As Boolean
        Get
            Return AspNetMaker9_Travel_System_Centralized.gsExport = "print"
        End Get
    End Property

    ' The phrases that the client script shows, from the language file
    Protected ReadOnly Property ClientPhrases() As String
        Get
            Dim lang As AspNetMaker9_Travel_System_Centralized.cLanguage = AspNetMaker9_Travel_System_Centralized.Language
            If lang Is Nothing Then Return "{}"
            Dim parts As New List(Of String)
            For Each id As String In New String() {"EnterRequiredField", "ExportToEmail"}
                parts.Add("""" & id & """: """ & AspNetMaker9_Travel_System_Centralized.ew_JsEncode2(lang.Phrase(id)) & """")
            Next
            Return "{" & String.Join(", ", parts.ToArray()) & "}"
        End Get
    End Property

    Protected ReadOnly Property UserName() As String
        Get
            Return Convert.ToString(Session(AspNetMaker9_Travel_System_Centralized.EW_SESSION_PREFIX & "UserName"))
        End Get
    End Property
End Class
