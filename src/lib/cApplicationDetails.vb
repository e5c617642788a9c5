Partial Public Class AspNetMaker9_Travel_System_Centralized

    '
    ' Table [dbo].[ApplicationDetails] (key DetailsID)
    '
    Public Class cApplicationDetails

        ''' <summary>
        ''' Part of every field's session keys (see cField.SessionValue), so it must stay unique per
        ''' table.
        ''' </summary>
        Public TableVar As String = "ApplicationDetails"

        Public TableCaption As String = "Application Details"

        Public UseTokenInUrl As Boolean = False

        Public CurrentAction As String = ""

        Public EventCancelled As Boolean = False

        Public SendEmail As Boolean = False

        Public CancelMessage As String = ""

        Public Export As String = ""

        Public RowType As Integer

        Public CurrentFilter As String = ""

        Public RowAttrs As New Dictionary(Of String, String)

        Public DetailsID, ApplicationID, Tittle_AR, Tittle_EN, TabName_AR, TabName_EN, Photo, PhotoCaption_AR, PhotoCaption_EN, Description_AR, Description_EN, Sort, Show, UserID_Add, Date_Add, UserID_Edit, Date_Edit As cField

        ''' <summary>
        ''' Holds the same fields in constructor order for ResetAttrs and SetupFieldTitles. A new
        ''' field must be declared, constructed and added here, or it is skipped by both.
        ''' </summary>
        Private m_Fields() As cField

        Private Const SESSION_PREFIX As String = EW_PROJECT_NAME & "_ApplicationDetails_"

        ''' <summary>
        ''' Language must be assigned in the request before construction, because the Sort field
        ''' reads a phrase from it.
        ''' </summary>
        Public Sub New(ByVal page As AspNetMakerPage)
            DetailsID = New cField(TableVar, "DetailsID", TypeCode.Int32, "Details ID")
            ApplicationID = New cField(TableVar, "ApplicationID", TypeCode.Int32, "Application")
            Tittle_AR = New cField(TableVar, "Tittle_AR", TypeCode.String, "Title (Arabic)")
            Tittle_EN = New cField(TableVar, "Tittle_EN", TypeCode.String, "Title (English)")
            TabName_AR = New cField(TableVar, "TabName_AR", TypeCode.String, "Tab Name (Arabic)")
            TabName_EN = New cField(TableVar, "TabName_EN", TypeCode.String, "Tab Name (English)")
            Photo = New cField(TableVar, "Photo", TypeCode.String, "Photo")
            ' The upload folder is relative to the application root and is resolved through
            ' ew_UploadPathEx.
            Photo.Upload = New cUpload(TableVar, "Photo")
            Photo.UploadPath = "upload/"
            PhotoCaption_AR = New cField(TableVar, "PhotoCaption_AR", TypeCode.String, "Photo Caption (Arabic)")
            PhotoCaption_EN = New cField(TableVar, "PhotoCaption_EN", TypeCode.String, "Photo Caption (English)")
            Description_AR = New cField(TableVar, "Description_AR", TypeCode.String, "Description (Arabic)")
            Description_EN = New cField(TableVar, "Description_EN", TypeCode.String, "Description (English)")
            Sort = New cField(TableVar, "Sort", TypeCode.Int32, "Sort")
            Sort.FldErrMsg = Language.Phrase("IncorrectInteger")
            Show = New cField(TableVar, "Show", TypeCode.Boolean, "Show")
            UserID_Add = New cField(TableVar, "UserID_Add", TypeCode.Int32, "Added By")
            Date_Add = New cField(TableVar, "Date_Add", TypeCode.DateTime, "Date Added")
            UserID_Edit = New cField(TableVar, "UserID_Edit", TypeCode.Int32, "Edited By")
            Date_Edit = New cField(TableVar, "Date_Edit", TypeCode.DateTime, "Date Edited")
            m_Fields = New cField() {DetailsID, ApplicationID, Tittle_AR, Tittle_EN, TabName_AR, TabName_EN, Photo, PhotoCaption_AR, PhotoCaption_EN, Description_AR, Description_EN, Sort, Show, UserID_Add, Date_Add, UserID_Edit, Date_Edit}
        End Sub

        ' Where to go back to: the URL kept in the session, else the list page
        Public ReadOnly Property ReturnUrl() As String
            Get
                ' Falls back to the list page when the session holds no return URL or an empty
                ' one.
                If ew_NotEmpty(ew_Session(SESSION_PREFIX & "ReturnUrl")) Then Return ew_Session(SESSION_PREFIX & "ReturnUrl")
                Return "ApplicationDetailslist.aspx"
            End Get
        End Property

        Public ReadOnly Property ViewUrl() As String
            Get
                ' The key is URL-encoded. When CurrentValue is Nothing, the result ends in
                ' "DetailsID=".
                Return "ApplicationDetailsview.aspx?DetailsID=" & HttpUtility.UrlEncode(Convert.ToString(DetailsID.CurrentValue))
            End Get
        End Property

        Public ReadOnly Property RowAttributes() As String
            Get
                Return cField.RenderAttrs("", RowAttrs)
            End Get
        End Property

        Public Property CurrentMasterTable() As String
            Get
                ' Reads as "" when no master table has been set.
                Return Convert.ToString(ew_Session(SESSION_PREFIX & "MasterTable"))
            End Get
            Set(ByVal v As String)
                ew_Session(SESSION_PREFIX & "MasterTable") = v
            End Set
        End Property

        ' "[column] = <integer>", or a filter that matches nothing when the value is no integer
        Private Shared Function IntegerFilter(ByVal column As String, ByVal value As Object) As String
            ' "12" gives "[ApplicationID] = 12". An empty value or "12a" gives "0=1", which
            ' matches no rows, so a bad key selects nothing rather than every row. Digits beyond
            ' Int64 range make CLng throw.
            If ew_Empty(value) OrElse Not ew_CheckInteger(value) Then Return "0=1"
            Return "[" & column & "] = " & CLng(value)
        End Function

        ' Filter of the master row ([dbo].[Application]) of the fixed parent
        Public ReadOnly Property MasterFilter() As String
            Get
                ' Only the Application master restricts rows; any other value, including "", gives
                ' no filter. With ApplicationID's session value 7 the result is "[ApplicationID] =
                ' 7".
                If CurrentMasterTable <> "Application" Then Return ""
                Return IntegerFilter("ApplicationID", ApplicationID.SessionValue)
            End Get
        End Property

        ' Filter of this table's rows under the fixed parent (both tables name the key ApplicationID)
        Public ReadOnly Property DetailFilter() As String
            Get
                Return MasterFilter
            End Get
        End Property

        ' Record key, kept in the session
        Public Sub SetKey(ByVal name As String, ByVal value As Object)
            ' For DetailsID the session key is
            ' "Travel_System_Centralized_ApplicationDetails_Key_DetailsID".
            ew_Session(SESSION_PREFIX & "Key_" & name) = value
        End Sub

        Public Function GetKey(ByVal name As String) As Object
            Return ew_Session(SESSION_PREFIX & "Key_" & name)
        End Function

        Public ReadOnly Property KeyFilter() As String
            Get
                ' Built from the field's current value, not from the key kept by SetKey.
                Return IntegerFilter("DetailsID", DetailsID.CurrentValue)
            End Get
        End Property

        Public ReadOnly Property SQL() As String
            Get
                ' CurrentFilter is placed after WHERE exactly as given, so it must already be
                ' valid SQL, such as the output of KeyFilter or MasterFilter.
                If ew_Empty(CurrentFilter) Then Return "SELECT * FROM [dbo].[ApplicationDetails]"
                Return "SELECT * FROM [dbo].[ApplicationDetails] WHERE " & CurrentFilter
            End Get
        End Property

        Public Sub ResetAttrs()
            ' Clears the row attributes and every field's view, edit, link and cell attributes,
            ' ready for the next row.
            RowAttrs.Clear()
            For Each fld As cField In m_Fields
                fld.ResetAttrs()
            Next
        End Sub

        ' Field titles become the input's tooltip
        Public Sub SetupFieldTitles()
            For Each fld As cField In m_Fields
                ' A field with an empty title keeps whatever title attribute it already had; a
                ' non-empty title overwrites it.
                If ew_NotEmpty(fld.FldTitle) Then fld.EditAttrs("title") = fld.FldTitle
            Next
        End Sub

        ' Insert a row of column values
        Public Sub Insert(ByVal rs As OrderedDictionary)
            ' Each key of rs becomes both a column and a parameter name: {Tittle_EN: "X", Sort: 3}
            ' gives INSERT ... ([Tittle_EN], [Sort]) VALUES (@Tittle_EN, @Sort). An empty rs gives
            ' an empty column list, which SQL Server rejects.
            Dim names As New List(Of String)
            Dim cmd As New SqlCommand("", Conn.Conn)
            For Each entry As DictionaryEntry In rs
                names.Add(CStr(entry.Key))
                ' A parameter whose value is Nothing counts as not supplied, so Nothing is
                ' replaced with DBNull.Value to store NULL.
                cmd.Parameters.AddWithValue("@" & CStr(entry.Key), If(entry.Value, DBNull.Value))
            Next
            cmd.CommandText = "INSERT INTO [dbo].[ApplicationDetails] ([" & String.Join("], [", names) & "]) VALUES (@" & String.Join(", @", names) & ")"
            cmd.ExecuteNonQuery()
        End Sub

        ' Table events
        Public Sub Row_Selecting(ByRef filter As String)
        End Sub

        Public Sub Row_Selected(ByVal rs As OrderedDictionary)
        End Sub

        Public Sub Row_Rendering()
        End Sub

        Public Sub Row_Rendered()
        End Sub

        Public Function Row_Inserting(ByVal rsold As OrderedDictionary, ByVal rsnew As OrderedDictionary) As Boolean
            Return True
        End Function

        Public Sub Row_Inserted(ByVal rsold As OrderedDictionary, ByVal rsnew As OrderedDictionary)
        End Sub

        ' Nothing is held open by the table object
        Public Sub Dispose()
        End Sub
    End Class

End Class
