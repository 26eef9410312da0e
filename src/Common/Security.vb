Imports System.Data.SqlClient

Partial Public Class AspNetMaker9_Travel_System_Centralized

    ''' <summary>
    ''' Sign-in state and rights. Users sign in against the Users table; the rights on a table
    ''' come from UserLevelPermissions for the user's level (bits: 1 add, 2 delete, 4 edit,
    ''' 8 list, 16 view); the Administrator level (-1) has every right.
    ''' </summary>
    Public Class cAdvancedSecurity
        Public Const AllowAddBit As Integer = 1
        Public Const AllowDeleteBit As Integer = 2
        Public Const AllowEditBit As Integer = 4
        Public Const AllowListBit As Integer = 8
        Public Const AllowViewBit As Integer = 16
        Public Const AdminLevel As Integer = -1
        Private Const AutoLoginCookie As String = "Travel_System_Centralized_AutoLogin"
        Private Const SessionPrefix As String = EW_SESSION_PREFIX

        Public CurrentUserLevel As Integer
        Public CurrentUserID As Object

        Public Sub New(ByVal page As AspNetMakerPage)
        End Sub

        Public Function IsLoggedIn() As Boolean
            Return ew_SameStr(ew_Session(SessionPrefix & "Status"), "login")
        End Function

        Public ReadOnly Property CurrentUserName() As String
            Get
                Return Convert.ToString(ew_Session(SessionPrefix & "UserName"))
            End Get
        End Property

        Public ReadOnly Property CurrentUserLevelID() As Integer
            Get
                Return ew_ConvertToInt(ew_Session(SessionPrefix & "UserLevelID"))
            End Get
        End Property

        ' The URL to return to after signing in
        Public Property LastUrl() As String
            Get
                Return Convert.ToString(ew_Session(SessionPrefix & "LastUrl"))
            End Get
            Set(ByVal value As String)
                ew_Session(SessionPrefix & "LastUrl") = value
            End Set
        End Property

        Public Sub SaveLastUrl()
            LastUrl = ew_CurrentUrl()
        End Sub

        ' Checks the user name and password against Users; on success the user is signed in
        Public Function ValidateUser(ByVal userName As String, ByVal password As String) As Boolean
            Dim cmd As SqlCommand = Conn.GetCommand("SELECT [UserID], [UserName], [UserLevelID] FROM [dbo].[Users] WHERE [UserName] = @UserName AND [Password] = @Password")
            cmd.Parameters.AddWithValue("@UserName", userName)
            cmd.Parameters.AddWithValue("@Password", password)
            Return SignIn(cmd)
        End Function

        Private Function SignIn(ByVal cmd As SqlCommand) As Boolean
            Using dr As SqlDataReader = cmd.ExecuteReader()
                If Not dr.Read() Then Return False
                ew_Session(SessionPrefix & "Status") = "login"
                ew_Session(SessionPrefix & "UserID") = dr("UserID")
                ew_Session(SessionPrefix & "UserName") = dr("UserName")
                ew_Session(SessionPrefix & "UserLevelID") = dr("UserLevelID")
                Return True
            End Using
        End Function

        ' Remembers the signed-in user for days in a cookie that AutoLogin reads back; days below 0
        ' remove the cookie
        Public Sub SetAutoLogin(ByVal days As Integer)
            Dim ticket As New FormsAuthenticationTicket(CurrentUserName, True, days * 24 * 60)
            Dim cookie As New HttpCookie(AutoLoginCookie, FormsAuthentication.Encrypt(ticket))
            cookie.Expires = DateTime.Now.AddDays(days)
            cookie.HttpOnly = True
            HttpContext.Current.Response.Cookies.Add(cookie)
        End Sub

        ' Signs in the user remembered by the cookie, if the cookie is valid and the user exists
        Public Function AutoLogin() As Boolean
            Dim cookie As HttpCookie = HttpContext.Current.Request.Cookies(AutoLoginCookie)
            If cookie Is Nothing OrElse ew_Empty(cookie.Value) Then Return False
            Dim ticket As FormsAuthenticationTicket
            Try
                ticket = FormsAuthentication.Decrypt(cookie.Value)
            Catch
                Return False
            End Try
            If ticket Is Nothing OrElse ticket.Expired Then Return False
            Dim cmd As SqlCommand = Conn.GetCommand("SELECT [UserID], [UserName], [UserLevelID] FROM [dbo].[Users] WHERE [UserName] = @UserName")
            cmd.Parameters.AddWithValue("@UserName", ticket.Name)
            Return SignIn(cmd)
        End Function

        ' Rights of the current user's level on a table
        Public Function TablePermission(ByVal tableName As String) As Integer
            If Not IsLoggedIn() Then Return 0
            If CurrentUserLevelID = AdminLevel Then Return AllowAddBit Or AllowDeleteBit Or AllowEditBit Or AllowListBit Or AllowViewBit
            ' On a connection of its own: a page's list reader may be open on the main one
            Conn.Params("@UserLevelID") = CurrentUserLevelID
            Conn.Params("@TableName") = tableName
            Try
                Dim dr As SqlDataReader = Conn.GetTempDataReader("SELECT [Permission] FROM [dbo].[UserLevelPermissions] WHERE [UserLevelID] = @UserLevelID AND [TableName] = @TableName")
                Return If(dr.Read(), ew_ConvertToInt(dr(0)), 0)
            Finally
                Conn.CloseTempDataReader()
            End Try
        End Function

        Public Sub LoadCurrentUserLevel(ByVal tableName As String)
            CurrentUserLevel = TablePermission(tableName)
        End Sub

        Public Sub LoadUserID()
            CurrentUserID = ew_Session(SessionPrefix & "UserID")
        End Sub

        Public Function AllowAdd(ByVal tableName As String) As Boolean
            Return (TablePermission(tableName) And AllowAddBit) <> 0
        End Function

        Public ReadOnly Property CanAdd() As Boolean
            Get
                Return (CurrentUserLevel And AllowAddBit) <> 0
            End Get
        End Property

        Public ReadOnly Property CanDelete() As Boolean
            Get
                Return (CurrentUserLevel And AllowDeleteBit) <> 0
            End Get
        End Property

        Public ReadOnly Property CanEdit() As Boolean
            Get
                Return (CurrentUserLevel And AllowEditBit) <> 0
            End Get
        End Property

        Public ReadOnly Property CanList() As Boolean
            Get
                Return (CurrentUserLevel And AllowListBit) <> 0
            End Get
        End Property

        Public ReadOnly Property CanView() As Boolean
            Get
                Return (CurrentUserLevel And AllowViewBit) <> 0
            End Get
        End Property

        ' Events around loading the rights and the user ID
        Public Sub TablePermission_Loading()
        End Sub

        Public Sub TablePermission_Loaded()
        End Sub

        Public Sub UserID_Loading()
        End Sub

        Public Sub UserID_Loaded()
        End Sub
    End Class
End Class
