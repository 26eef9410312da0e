Partial Public Class AspNetMaker9_Travel_System_Centralized

    ' Table object of the Application table; on the pages it hides Page.Application
    Public Shadows Application As cApplication

    ' Table Application
    Public Class cApplication
        Inherits cTable

        ''' <summary>
        ''' Each of these nine fields is assigned in the constructor below, with the same text as
        ''' field name and column name.
        ''' </summary>
        Public ApplicationID, ApplicationName, ApplicationName_EN, Show_About, Show_Terms, Show_FAQ, Show_The_Travel_System_Website, ViewsAR, ViewsEN As cField

        Public Sub New(ByVal page As AspNetMakerPage)
            ' Builds the Application table object with ApplicationID as the third argument; page
            ' is not used, so any page that creates it gets the same fields.
            MyBase.New("Application", "Application", "ApplicationID")
            ApplicationID = New cField(Me, "ApplicationID", "ApplicationID")
            ApplicationName = New cField(Me, "ApplicationName", "ApplicationName")
            ApplicationName_EN = New cField(Me, "ApplicationName_EN", "ApplicationName_EN")
            Show_About = New cField(Me, "Show_About", "Show_About")
            Show_Terms = New cField(Me, "Show_Terms", "Show_Terms")
            Show_FAQ = New cField(Me, "Show_FAQ", "Show_FAQ")
            Show_The_Travel_System_Website = New cField(Me, "Show_The_Travel_System_Website", "Show_The_Travel_System_Website")
            ' ViewsAR and ViewsEN are plain fields here; nothing in this class reads or changes
            ' them.
            ViewsAR = New cField(Me, "ViewsAR", "ViewsAR")
            ViewsEN = New cField(Me, "ViewsEN", "ViewsEN")
        End Sub
    End Class
End Class
