Partial Public Class AspNetMaker9_Travel_System_Centralized

    ' Table object of the uploaded-file pages
    Public UploadFiles As cUploadFiles

    ' The upload folder of web.config (appSettings UploadDestPath, relative to the site root) as
    ' a URL path (e.g. "/admin/uploads/") or, with physical, as a folder on disk
    Public Shared Function ew_UploadPathEx(ByVal physical As Boolean, ByVal path As String) As String
        Dim sPath As String = "~/" & path.TrimStart("/"c)
        If Not sPath.EndsWith("/") Then sPath &= "/"
        If physical Then Return HttpContext.Current.Server.MapPath(sPath)
        Return VirtualPathUtility.ToAbsolute(sPath)
    End Function

    ' The stored file of an upload field
    Public Class cUpload
        Public DbValue As Object

        Public ReadOnly Property UploadPath() As String
            Get
                Return Convert.ToString(ConfigurationManager.AppSettings("UploadDestPath"))
            End Get
        End Property

        ' The stored file on disk, Nothing when no file is stored
        Public ReadOnly Property PhysicalFile() As String
            Get
                If ew_Empty(DbValue) Then Return Nothing
                Return System.IO.Path.Combine(ew_UploadPathEx(True, UploadPath), System.IO.Path.GetFileName(Convert.ToString(DbValue)))
            End Get
        End Property

        ' The URL of the stored file
        Public ReadOnly Property Url() As String
            Get
                Return ew_UploadPathEx(False, UploadPath) & Uri.EscapeDataString(Convert.ToString(DbValue))
            End Get
        End Property
    End Class

    ' A field whose value is the name of a file in the upload folder
    Public Class cUploadField
        Inherits cField

        Public Upload As New cUpload

        Public Sub New(ByVal table As cTable, ByVal fldVar As String, ByVal fldName As String)
            MyBase.New(table, fldVar, fldName)
        End Sub
    End Class

    ' Table UploadFiles
    Public Class cUploadFiles
        Inherits cTable

        Public zUpload As cUploadField
        Public UploadFileID, Title, UserID_Add, Date_Add, UserID_Edit, Date_Edit As cField

        Public Sub New(ByVal page As AspNetMakerPage)
            MyBase.New("UploadFiles", "UploadFiles", "UploadFileID")
            UploadFileID = New cField(Me, "UploadFileID", "UploadFileID")
            zUpload = New cUploadField(Me, "zUpload", "Upload")
            Title = New cField(Me, "Title", "Title")
            UserID_Add = New cField(Me, "UserID_Add", "UserID_Add")
            Date_Add = New cField(Me, "Date_Add", "Date_Add")
            UserID_Edit = New cField(Me, "UserID_Edit", "UserID_Edit")
            Date_Edit = New cField(Me, "Date_Edit", "Date_Edit")
        End Sub
    End Class
End Class
