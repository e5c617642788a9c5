Partial Public Class AspNetMaker9_Travel_System_Centralized

    '
    ' Sign-in state and per-table rights of the user's level ([dbo].[UserLevelPermissions]; the
    ' administrator level, -1, has all rights)
    '
    Public Class cAdvancedSecurity

        Public Const EW_ALLOW_ADD As Integer = 1

        Public Const EW_USER_LEVEL_ADMIN As Integer = -1

        ''' <summary>
        ''' Session keys become "Travel_System_Centralized_Status", "..._UserID", "..._UserLevel"
        ''' and "..._LastUrl".
        ''' </summary>
        Private Const SESSION_PREFIX As String = EW_PROJECT_NAME & "_"

        Public CurrentUserID As Object

        ''' <summary>
        ''' A bit mask of rights on one table: 0 means none, and -1 has every bit set, so every
        ''' check passes.
        ''' </summary>
        Private m_Permission As Integer = 0

        Public Sub New(ByVal page As AspNetMakerPage)
        End Sub

        Public Function IsLoggedIn() As Boolean
            Return Convert.ToString(ew_Session(SESSION_PREFIX & "Status")) = "login"
        End Function

        ' Sign in from the remembered-login cookie (autologin, username, password)
        Public Function AutoLogin() As Boolean
            Dim cookie As HttpCookie = HttpContext.Current.Request.Cookies(EW_PROJECT_NAME)
            ' Without the cookie, or without its autologin flag, nothing is queried. Otherwise
            ' Conn must already be open.
            If cookie Is Nothing OrElse cookie("autologin") <> "autologin" Then Return False
            Dim cmd As New SqlCommand("SELECT [UserID], [Password], [UserLevel] FROM [dbo].[Users] WHERE [UserName] = @UserName", Conn.Conn)
            cmd.Parameters.AddWithValue("@UserName", Convert.ToString(cookie("username")))
            Using dr As SqlDataReader = cmd.ExecuteReader()
                ' Fails when the user name is unknown or the stored password text differs from the
                ' cookie's. The session is written only when both checks pass.
                If Not dr.Read() OrElse Convert.ToString(dr("Password")) <> cookie("password") Then Return False
                ew_Session(SESSION_PREFIX & "Status") = "login"
                ew_Session(SESSION_PREFIX & "UserID") = dr("UserID")
                ew_Session(SESSION_PREFIX & "UserLevel") = Convert.ToInt32(dr("UserLevel"))
            End Using
            Return True
        End Function

        Public Sub SaveLastUrl()
            ew_Session(SESSION_PREFIX & "LastUrl") = HttpContext.Current.Request.RawUrl
        End Sub

        ' Rights of the signed-in user's level on the table
        Public Sub LoadCurrentUserLevel(ByVal table As String)
            ' Cleared first so that a previous table's rights never carry over; a signed-out user
            ' keeps 0.
            m_Permission = 0
            If Not IsLoggedIn() Then Exit Sub
            Dim level As Integer = Convert.ToInt32(ew_Session(SESSION_PREFIX & "UserLevel"))
            If level = EW_USER_LEVEL_ADMIN Then
                m_Permission = -1
                Exit Sub
            End If
            Dim cmd As New SqlCommand("SELECT [Permission] FROM [dbo].[UserLevelPermissions] WHERE [UserLevelID] = @UserLevelID AND [TableName] = @TableName", Conn.Conn)
            cmd.Parameters.AddWithValue("@UserLevelID", level)
            cmd.Parameters.AddWithValue("@TableName", table)
            ' ExecuteScalar returns Nothing when the level has no row for this table, and
            ' Convert.ToInt32(Nothing) is 0, so that table gets no rights.
            m_Permission = Convert.ToInt32(cmd.ExecuteScalar())
        End Sub

        Public ReadOnly Property CanAdd() As Boolean
            Get
                ' Permission 5 (binary 101) And 1 gives 1, so CanAdd is True. Permission 4 gives
                ' 0, so it is False. -1 gives True.
                Return (m_Permission And EW_ALLOW_ADD) = EW_ALLOW_ADD
            End Get
        End Property

        Public Sub LoadUserID()
            ' Nothing while no one is signed in.
            CurrentUserID = ew_Session(SESSION_PREFIX & "UserID")
        End Sub

        ' Events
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
