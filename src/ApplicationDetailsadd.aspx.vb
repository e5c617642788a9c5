' Serves the page that adds one row to the ApplicationDetails table, either blank or copied from
' an existing row. Page_Load creates the inner page object, whose constructor attaches shared
' table objects and a connection to this parent page. Page_Init then checks login and add
' permission, and Page_Main picks an action code: "I" for a blank form, "C" to copy, or "A" to
' insert a posted form. Page_Main then renders the add row. Messages pass between requests through
' session keys prefixed with the project name. Page_Terminate tears everything down and optionally
' redirects, and it runs again through Dispose when the page unloads.
Imports System.Web
Imports System.Web.Mail
Imports System.Web.UI
Imports System.Web.UI.WebControls
Imports System.Web.Profile
Imports System.Collections
Imports System.Collections.Specialized
Imports System.Web.SessionState

Partial Public Class ApplicationDetailsadd
    Inherits AspNetMaker9_Travel_System_Centralized
    Implements System.Web.SessionState.IRequiresSessionState

    ''' <summary>
    ''' Holds the page object for one request. It is created fresh in Page_Load and disposed in
    ''' Page_Unload, so no state in it outlives the request except what it writes to session.
    ''' </summary>
    Public ApplicationDetails_add As cApplicationDetails_add

    '
    ' Page_Load
    '
    Protected Sub Page_Load(ByVal sender As Object, ByVal e As System.EventArgs)
        ' The page object must exist before Page_Init runs, because its constructor attaches the
        ' table objects, language and connection that the security checks and Page_Main rely on.
        ApplicationDetails_add = New cApplicationDetails_add(Me)
        CurrentPage = ApplicationDetails_add

        'Page init (auto generated script)
        ApplicationDetails_add.Page_Init()

        ' Enable Response Buffering
        Response.Buffer = True

        ' Write your html here
        ew_Header(False)

        ' Main Processing (Auto Generated)
        ApplicationDetails_add.Page_Main()
    End Sub

    ' Dispose
    Protected Sub Page_Unload(ByVal sender As Object, ByVal e As EventArgs)
        ' The field stays Nothing if Page_Load never ran. Dispose calls Page_Terminate with an
        ' empty URL, so teardown happens here without a second redirect.
        If Not ApplicationDetails_add Is Nothing Then
            ApplicationDetails_add.Dispose()
        End If
    End Sub

#Region "Page Class"

    ''' <summary>
    ''' Page logic for adding an ApplicationDetails row. Every field value lives on the shared
    ''' ApplicationDetails table object, so methods pass data through its CurrentValue, FormValue,
    ''' DbValue, EditValue and ViewValue properties rather than through parameters.
    ''' </summary>
    Public Class cApplicationDetails_add
        Inherits AspNetMakerPage
        Implements IDisposable

        ' Used by system generated functions
        Private drWrk As System.Data.Common.DbDataReader

        ''' <summary>
        ''' sSqlWrk, sWhereWrk and sFilterWrk are scratch buffers for the lookup queries in
        ''' RenderRow. Each lookup resets all three before building its SELECT, so nothing carries
        ''' over from one field to the next.
        ''' </summary>
        Private sSqlWrk As String

        Private sWhereWrk As String

        Private sFilterWrk As String

        ''' <summary>
        ''' Option lists built in RenderRow are ArrayLists of OrderedDictionary entries. Key "0"
        ''' holds the stored value and key "1" holds the display text.
        ''' </summary>
        Private alwrk As ArrayList

        Private odwrk As OrderedDictionary

        ''' <summary>
        ''' PageHeader and PageFooter start empty, so nothing is written unless they are set or the
        ''' rendering hooks supply text.
        ''' </summary>
        Public PageHeader As String = ""

        Public PageFooter As String = ""

        ''' <summary>
        ''' DbMasterFilter and DbDetailFilter are refreshed from the table object at the end of
        ''' every SetUpMasterParms call.
        ''' </summary>
        Public DbMasterFilter As String

        Public DbDetailFilter As String

        Public Priv As Integer

        ''' <summary>
        ''' Set by LoadOldRecord. Page_Main converts it with Conn.GetRow and passes the result to
        ''' AddRow as RsOld, where it supplies the Photo value when the upload action is "1". It is
        ''' Nothing when no DetailsID key is stored.
        ''' </summary>
        Public OldRecordset As System.Data.SqlClient.SqlDataReader = Nothing

        ''' <summary>
        ''' True when the request names an existing row to copy. On a form post it takes the result
        ''' of LoadOldRecord instead.
        ''' </summary>
        Public CopyRecord As Boolean

        '
        ' Message
        '
        Public Property Message() As String
            Get
                ' Returns whatever is stored under the session key, converted with CStr, so a key
                ' that was never set yields Nothing.
                Return CStr(ew_Session(EW_PROJECT_NAME & "_Message"))
            End Get
            Set(ByVal v As String)
                ' Assigning appends rather than replaces. The current session text is merged with
                ' v through ew_AddMessage and written back, so two assignments before ShowMessage
                ' both reach the page.
                Dim msg As String = Convert.ToString(ew_Session(EW_PROJECT_NAME & "_Message"))
                ew_AddMessage(msg, v)
                ew_Session(EW_PROJECT_NAME & "_Message") = msg
            End Set
        End Property

        '
        ' Failure Message
        '
        Public Property FailureMessage() As String
            Get
                ' Uses the same append-on-assign scheme under a separate session key. Page_Main,
                ' LoadRow and AddRow feed validation, lookup and insert errors into it.
                Return CStr(ew_Session(EW_PROJECT_NAME & "_Failure_Message"))
            End Get
            Set(ByVal v As String)
                Dim msg As String = Convert.ToString(ew_Session(EW_PROJECT_NAME & "_Failure_Message"))
                ew_AddMessage(msg, v)
                ew_Session(EW_PROJECT_NAME & "_Failure_Message") = msg
            End Set
        End Property

        '
        ' Success Message
        '
        Public Property SuccessMessage() As String
            Get
                Return CStr(ew_Session(EW_PROJECT_NAME & "_Success_Message"))
            End Get
            Set(ByVal v As String)
                ' Uses the same append-on-assign scheme. Page_Main sets this only after a
                ' successful insert, just before redirecting, so the text shows on the page it
                ' redirects to.
                Dim msg As String = Convert.ToString(ew_Session(EW_PROJECT_NAME & "_Success_Message"))
                ew_AddMessage(msg, v)
                ew_Session(EW_PROJECT_NAME & "_Success_Message") = msg
            End Set
        End Property

        '
        ' Show Message
        '
        Public Sub ShowMessage()
            ' Handles the three message kinds in a fixed order: general, success, failure. Each is
            ' copied to a local so the Message_Showing hook can change it by reference. It is
            ' written inside its own CSS class only when not empty, and its session key is then
            ' cleared so it shows exactly once.
            Dim sErrorMessage As String
            Dim sMessage As String = Message
            Message_Showing(sMessage, "")
            If ew_NotEmpty(sMessage) Then ' Message in Session, display
                ew_Write("<p class=""ewMessage"">" & sMessage & "</p>")
                ew_Session(EW_PROJECT_NAME & "_Message") = "" ' Clear message in Session
            End If

            ' Success message
            Dim sSuccessMessage As String = SuccessMessage
            Message_Showing(sSuccessMessage, "success")
            If ew_NotEmpty(sSuccessMessage) Then ' Message in Session, display
                ew_Write("<p class=""ewSuccessMessage"">" & sSuccessMessage & "</p>")
                ew_Session(EW_PROJECT_NAME & "_Success_Message") = "" ' Clear message in Session
            End If

            ' Failure message
            sErrorMessage = FailureMessage
            Message_Showing(sErrorMessage, "failure")
            If ew_NotEmpty(sErrorMessage) Then ' Message in Session, display
                ew_Write("<p class=""ewErrorMessage"">" & sErrorMessage & "</p>")
                ew_Session(EW_PROJECT_NAME & "_Failure_Message") = "" ' Clear message in Session
            End If
        End Sub

        '
        ' Page URL
        '
        Public ReadOnly Property PageUrl() As String
            Get
                ' The URL always ends in "?" or "&" so callers can append parameters directly.
                ' With tokens on and TableVar "ApplicationDetails", the result is "<current
                ' page>?t=ApplicationDetails&".
                Dim sUrl As String = ew_CurrentPage() & "?"
                If ApplicationDetails.UseTokenInUrl Then sUrl = sUrl & "t=" & ApplicationDetails.TableVar & "&"
                Return sUrl
            End Get
        End Property

        '
        ' Show Page Header
        '
        Public Sub ShowPageHeader()
            Dim sHeader As String = PageHeader
            Page_DataRendering(sHeader)
            If ew_NotEmpty(sHeader) Then ew_Write("<p class=""aspnetmaker"">" & sHeader & "</p>")
        End Sub

        '
        ' Show Page Footer
        '
        Public Sub ShowPageFooter()
            Dim sFooter As String = PageFooter
            Page_DataRendered(sFooter)
            If ew_NotEmpty(sFooter) Then ew_Write("<p class=""aspnetmaker"">" & sFooter & "</p>")
        End Sub

        '
        ' Validate page request
        '
        Public Function IsPageRequest() As Boolean
            ' When tokens are in use, a request belongs to this page only if its "t" value equals
            ' TableVar. The query string is checked after the form, so a non-empty query value
            ' overrides the form result. With neither present the result is False. Without tokens
            ' every request is accepted.
            If ApplicationDetails.UseTokenInUrl Then
                Dim bResult As Boolean = False
                If ObjForm IsNot Nothing Then bResult = (ApplicationDetails.TableVar = ObjForm.GetValue("t"))
                If ew_Get("t") <> "" Then bResult = (ApplicationDetails.TableVar = ew_Get("t"))
                Return bResult
            Else
                Return True
            End If
        End Function

        ' ASP.NET page object
        Public ReadOnly Property AspNetPage() As ApplicationDetailsadd
            Get
                ' The parent stored by the constructor is always an ApplicationDetailsadd here, so
                ' the cast succeeds for pages built from Page_Load.
                Return CType(m_ParentPage, ApplicationDetailsadd)
            End Get
        End Property

        ' ApplicationDetails
        Public Property ApplicationDetails() As cApplicationDetails
            Get
                ' The table properties read and write through the parent page, so every page
                ' object on the same parent shares one instance of each table object. The
                ' constructor creates an instance only when the parent has none.
                Return ParentPage.ApplicationDetails
            End Get
            Set(ByVal v As cApplicationDetails)
                ParentPage.ApplicationDetails = v
            End Set
        End Property

        ' Application
        Public Property Application() As cApplication
            Get
                Return ParentPage.Application
            End Get
            Set(ByVal v As cApplication)
                ParentPage.Application = v
            End Set
        End Property

        ' Users
        Public Property Users() As cUsers
            Get
                Return ParentPage.Users
            End Get
            Set(ByVal v As cUsers)
                ParentPage.Users = v
            End Set
        End Property

        '
        ' Page Init (Add)
        '
        Public Sub New(ByRef APage As AspNetMaker9_Travel_System_Centralized)
            ' Initialize
            m_ParentPage = APage
            ' Registers this object as the current page object and names it for the shared base.
            ' It creates Language, the three table objects and the connection only when absent.
            ' Pointing m_Table and CurrentTable at ApplicationDetails makes TableName and other
            ' table-level helpers resolve to that table.
            m_Page = Me
            m_PageID = "add"
            m_PageObjName = "ApplicationDetails_add"
            m_PageObjTypeName = "cApplicationDetails_add"

            ' Page Object
            If Language Is Nothing Then Language = New cLanguage(Me)
            If ApplicationDetails Is Nothing Then ApplicationDetails = New cApplicationDetails(Me)
            If Application Is Nothing Then Application = New cApplication(Me)
            If Users Is Nothing Then Users = New cUsers(Me)

            ' Set up table name (used by Table Object)
            m_TableName = "ApplicationDetails"

            ' Table Object
            m_Table = ApplicationDetails
            CurrentTable = ApplicationDetails

            ' Connect to database
            If Conn Is Nothing Then Conn = New cConnection()
        End Sub

#Region "Page Events"

        '
        ' Page_Init
        '
        Public Sub Page_Init()

            ' Security
            Security = New cAdvancedSecurity(Me)
            ' Tries an automatic login before giving up. Page_Terminate redirects with
            ' Response.Redirect, which by default ends the response, so an unauthenticated request
            ' does not continue to the permission checks.
            If Not Security.IsLoggedIn() Then Security.AutoLogin()
            If Not Security.IsLoggedIn() Then
                Security.SaveLastUrl()
                Page_Terminate("login.aspx")
            End If
            ' The loading and loaded events bracket the permission load, so a handler can adjust
            ' the user level for this table before CanAdd is tested below.
            Security.TablePermission_Loading()
            Security.LoadCurrentUserLevel(TableName)
            Security.TablePermission_Loaded()
            If Not Security.IsLoggedIn() Then
                Security.SaveLastUrl()
                Page_Terminate("login.aspx")
            End If
            ' A logged-in user without add rights is sent to the list page, after the current URL
            ' is saved for a later return.
            If Not Security.CanAdd Then
                Security.SaveLastUrl()
                Page_Terminate("ApplicationDetailslist.aspx")
            End If

            ' Get user id
            Security.UserID_Loading()
            ' The user id is loaded only for a logged-in session. The surrounding events run
            ' either way.
            If Security.IsLoggedIn() Then Security.LoadUserID()
            Security.UserID_Loaded()

            ' Create form object
            ObjForm = New cFormObj()

            ' Begin page
            ParentPage.Page_Loading()
            ' ObjForm must exist before Page_Main, which reads "a_add" from it. The parent's
            ' Page_Loading runs before this page's own empty Page_Load hook.
            Page_Load()
        End Sub

        '
        ' Class terminate
        '
        Public Sub Dispose() Implements IDisposable.Dispose
            ' Teardown without a redirect target. It disposes the connection and table objects
            ' even when Page_Main finished normally.
            Page_Terminate("")
        End Sub

        '
        ' Page_Terminate
        '
        Public Sub Page_Terminate(ByVal url As String)

            ' Page Unload event
            Page_Unload()

            'Page unloaded (auto generated script)
            ParentPage.Page_Unloaded()

            ' Page Redirecting event
            Dim sRedirectUrl As String = url
            ' The redirecting hook may rewrite the target by reference, and an empty result means
            ' no redirect. The connection and table objects are disposed first, so no database
            ' work can happen after this point. Response.Clear drops the buffered output, which
            ' Page_Load enabled, before Redirect.
            Page_Redirecting(sRedirectUrl)

            ' Terminate connection
            Conn.Dispose()

            ' Dispose table object(s)
            ApplicationDetails.Dispose()
            Application.Dispose()
            Users.Dispose()

            ' Go to URL if specified
            If ew_NotEmpty(sRedirectUrl) Then
                HttpContext.Current.Response.Clear()
                HttpContext.Current.Response.Redirect(sRedirectUrl)
            End If
        End Sub

#End Region

#Region "Page Main"

        '
        ' Page Main
        '
        Public Sub Page_Main()

            ' Process master key
            SetUpMasterParms()

            ' A post carries the action code in "a_add". LoadOldRecord runs before LoadFormValues
            ' so the stored DetailsID key and old row are in place first. If validation fails, the
            ' action is reset to "I" so the Select Case below does nothing, and the form is
            ' re-rendered with the posted values and the errors in FailureMessage.
            If ew_NotEmpty(ObjForm.GetValue("a_add")) Then ' Process form if post back
                ApplicationDetails.CurrentAction = ObjForm.GetValue("a_add") ' Get form action
                CopyRecord = LoadOldRecord() ' Load old recordset
                LoadFormValues() ' Load form values
                If Not ValidateForm() Then
                    ApplicationDetails.CurrentAction = "I" ' Form error, reset action
                    ApplicationDetails.EventCancelled = True ' Event cancelled
                    RestoreFormValues()
                    FailureMessage = gsFormError
                End If
            Else ' Not post back form

                ' Load key values from QueryString
                CopyRecord = True
                ' Without a post, a DetailsID in the query string becomes the stored key and
                ' selects copy mode "C". If it is absent, the key is cleared and the blank form
                ' gets its default values under action "I".
                If ew_Get("DetailsID") <> "" Then
                    ApplicationDetails.DetailsID.QueryStringValue = ew_Get("DetailsID")
                    ApplicationDetails.SetKey("DetailsID", ApplicationDetails.DetailsID.CurrentValue) ' Set up key
                Else
                    ApplicationDetails.SetKey("DetailsID", "") ' Clear key
                    CopyRecord = False
                End If
                If CopyRecord Then
                    ApplicationDetails.CurrentAction = "C" ' Copy record
                Else
                    ApplicationDetails.CurrentAction = "I" ' Display blank record
                    LoadDefaultValues() ' Load default values
                End If
            End If

            ' Perform action based on action code
            Select Case ApplicationDetails.CurrentAction
                Case "I" ' Blank record, no action required
                Case "C" ' Copy an existing record
                    ' Copy mode fills the current values from the existing row, so the add form
                    ' opens pre-filled. The row is found through the DetailsID key filter. If no
                    ' row matches, the user goes back to the list with a "NoRecord" message.
                    If Not LoadRow() Then ' Load row
                        FailureMessage = Language.Phrase("NoRecord") ' No record found
                        Page_Terminate("ApplicationDetailslist.aspx") ' No matching record, return to list
                    End If
                Case "A" ' Add new record
                    ApplicationDetails.SendEmail = True ' Send email on add success
                    ' Insert mode passes the old row, which is used only for the Photo value, to
                    ' AddRow. After success it redirects to the stored return URL, replaced by the
                    ' table's ViewUrl when that URL points at the view page. After a failure, the
                    ' posted values are restored so the form re-renders with them.
                    If AddRow(Conn.GetRow(OldRecordset)) Then ' Add successful
                        SuccessMessage = Language.Phrase("AddSuccess") ' Set up success message
                        Dim sReturnUrl As String = ApplicationDetails.ReturnUrl
                        If ew_GetPageName(sReturnUrl) = "ApplicationDetailsview.aspx" Then sReturnUrl = ApplicationDetails.ViewUrl
                        Page_Terminate(sReturnUrl) ' Return to caller
                    Else
                        ApplicationDetails.EventCancelled = True ' Event cancelled
                        RestoreFormValues() ' Add failed, restore form values
                    End If
            End Select

            ' Render row based on row type
            ApplicationDetails.RowType = EW_ROWTYPE_ADD  ' Render add type

            ' Render row
            ApplicationDetails.ResetAttrs()
            ' Page_Main sets RowType to add just before this call and resets attributes, so
            ' RenderRow takes its add branch here whatever action ran above.
            RenderRow()
        End Sub

        '
        ' Get upload files
        '
        Public Sub GetUploadFiles()
            ' The form index is saved, set to 0 to read "a_confirm" from the base form, and then
            ' restored for the upload. A confirmation post restores the upload from session.
            ' Otherwise the file is read from the form, and on failure its message is written and
            ' the request ends. A new upload is saved to session, and its file name becomes the
            ' Photo current value.
            Dim index As Integer
            index = ObjForm.Index
            ObjForm.Index = 0
            Dim bPostBack As Boolean = ew_NotEmpty(ObjForm.GetValue("a_confirm"))
            ObjForm.Index = index
            ApplicationDetails.Photo.Upload.Index = ObjForm.Index
            ApplicationDetails.Photo.Upload.RestoreDbFromSession()
            If bPostBack Then
                ApplicationDetails.Photo.Upload.RestoreFromSession()
            Else
                ApplicationDetails.Photo.Upload.SetForm(ObjForm)
                If Not ApplicationDetails.Photo.Upload.UploadFile() Then
                    ew_Write(ApplicationDetails.Photo.Upload.Message)
                    Page_Terminate("")
                    ew_End()
                End If
                ApplicationDetails.Photo.Upload.SaveToSession()
                ApplicationDetails.Photo.CurrentValue = ApplicationDetails.Photo.Upload.FileName
            End If
        End Sub

        '
        ' Load default values
        '
        Public Sub LoadDefaultValues()
            ' Blank-form defaults. Most fields get DBNull with OldValue matching. Photo is cleared
            ' in both its upload DbValue and its current value, and Sort and Show start at 1
            ' without an OldValue.
            ApplicationDetails.ApplicationID.CurrentValue = System.DBNull.Value
            ApplicationDetails.ApplicationID.OldValue = ApplicationDetails.ApplicationID.CurrentValue
            ApplicationDetails.Tittle_AR.CurrentValue = System.DBNull.Value
            ApplicationDetails.Tittle_AR.OldValue = ApplicationDetails.Tittle_AR.CurrentValue
            ApplicationDetails.Tittle_EN.CurrentValue = System.DBNull.Value
            ApplicationDetails.Tittle_EN.OldValue = ApplicationDetails.Tittle_EN.CurrentValue
            ApplicationDetails.TabName_AR.CurrentValue = System.DBNull.Value
            ApplicationDetails.TabName_AR.OldValue = ApplicationDetails.TabName_AR.CurrentValue
            ApplicationDetails.TabName_EN.CurrentValue = System.DBNull.Value
            ApplicationDetails.TabName_EN.OldValue = ApplicationDetails.TabName_EN.CurrentValue
            ApplicationDetails.Photo.Upload.DbValue = System.DBNull.Value
            ApplicationDetails.Photo.OldValue = ApplicationDetails.Photo.Upload.DbValue
            ApplicationDetails.Photo.CurrentValue = System.DBNull.Value
            ApplicationDetails.PhotoCaption_AR.CurrentValue = System.DBNull.Value
            ApplicationDetails.PhotoCaption_AR.OldValue = ApplicationDetails.PhotoCaption_AR.CurrentValue
            ApplicationDetails.PhotoCaption_EN.CurrentValue = System.DBNull.Value
            ApplicationDetails.PhotoCaption_EN.OldValue = ApplicationDetails.PhotoCaption_EN.CurrentValue
            ApplicationDetails.Description_AR.CurrentValue = System.DBNull.Value
            ApplicationDetails.Description_AR.OldValue = ApplicationDetails.Description_AR.CurrentValue
            ApplicationDetails.Description_EN.CurrentValue = System.DBNull.Value
            ApplicationDetails.Description_EN.OldValue = ApplicationDetails.Description_EN.CurrentValue
            ApplicationDetails.Sort.CurrentValue = 1
            ' A Show value of 1 preselects the option whose stored value is "1" in the list
            ' RenderRow builds for this field.
            ApplicationDetails.Show.CurrentValue = 1
            ApplicationDetails.UserID_Add.CurrentValue = System.DBNull.Value
            ApplicationDetails.UserID_Add.OldValue = ApplicationDetails.UserID_Add.CurrentValue
            ApplicationDetails.Date_Add.CurrentValue = System.DBNull.Value
            ApplicationDetails.Date_Add.OldValue = ApplicationDetails.Date_Add.CurrentValue
        End Sub

        '
        ' Load form values
        '
        Public Sub LoadFormValues()

            ' Get upload data
            GetUploadFiles()

            ' Load from form
            If Not ApplicationDetails.ApplicationID.FldIsDetailKey Then
                ' Each field is read from its "x_" form input unless it is marked as a detail key,
                ' in which case the master link supplies it. Photo comes from GetUploadFiles
                ' above, and DetailsID is never read from the form because AddRow takes it from
                ' the database after the insert.
                ApplicationDetails.ApplicationID.FormValue = ObjForm.GetValue("x_ApplicationID")
            End If
            If Not ApplicationDetails.Tittle_AR.FldIsDetailKey Then
                ApplicationDetails.Tittle_AR.FormValue = ObjForm.GetValue("x_Tittle_AR")
            End If
            If Not ApplicationDetails.Tittle_EN.FldIsDetailKey Then
                ApplicationDetails.Tittle_EN.FormValue = ObjForm.GetValue("x_Tittle_EN")
            End If
            If Not ApplicationDetails.TabName_AR.FldIsDetailKey Then
                ApplicationDetails.TabName_AR.FormValue = ObjForm.GetValue("x_TabName_AR")
            End If
            If Not ApplicationDetails.TabName_EN.FldIsDetailKey Then
                ApplicationDetails.TabName_EN.FormValue = ObjForm.GetValue("x_TabName_EN")
            End If
            If Not ApplicationDetails.PhotoCaption_AR.FldIsDetailKey Then
                ApplicationDetails.PhotoCaption_AR.FormValue = ObjForm.GetValue("x_PhotoCaption_AR")
            End If
            If Not ApplicationDetails.PhotoCaption_EN.FldIsDetailKey Then
                ApplicationDetails.PhotoCaption_EN.FormValue = ObjForm.GetValue("x_PhotoCaption_EN")
            End If
            If Not ApplicationDetails.Description_AR.FldIsDetailKey Then
                ApplicationDetails.Description_AR.FormValue = ObjForm.GetValue("x_Description_AR")
            End If
            If Not ApplicationDetails.Description_EN.FldIsDetailKey Then
                ApplicationDetails.Description_EN.FormValue = ObjForm.GetValue("x_Description_EN")
            End If
            If Not ApplicationDetails.Sort.FldIsDetailKey Then
                ApplicationDetails.Sort.FormValue = ObjForm.GetValue("x_Sort")
            End If
            If Not ApplicationDetails.Show.FldIsDetailKey Then
                ApplicationDetails.Show.FormValue = ObjForm.GetValue("x_Show")
            End If
            If Not ApplicationDetails.UserID_Add.FldIsDetailKey Then
                ApplicationDetails.UserID_Add.FormValue = ObjForm.GetValue("x_UserID_Add")
            End If
            If Not ApplicationDetails.Date_Add.FldIsDetailKey Then
                ApplicationDetails.Date_Add.FormValue = ObjForm.GetValue("x_Date_Add")
                ' Only when the form actually posted the date is the current value converted back
                ' from display format 11, the same code RenderRow uses with ew_FormatDateTime.
                If ObjForm.HasValue("x_Date_Add") Then
                    ApplicationDetails.Date_Add.CurrentValue = ew_UnformatDateTime(ApplicationDetails.Date_Add.CurrentValue, 11)
                End If
            End If
        End Sub

        '
        ' Restore form values
        '
        Public Sub RestoreFormValues()
            ' LoadOldRecord runs first so the stored key and old row values are reloaded. Every
            ' field is then overwritten from its form value, so the re-rendered form shows what
            ' the user typed rather than the stored row. The date is unformatted with code 11 as
            ' in LoadFormValues.
            LoadOldRecord()
            ApplicationDetails.ApplicationID.CurrentValue = ApplicationDetails.ApplicationID.FormValue
            ApplicationDetails.Tittle_AR.CurrentValue = ApplicationDetails.Tittle_AR.FormValue
            ApplicationDetails.Tittle_EN.CurrentValue = ApplicationDetails.Tittle_EN.FormValue
            ApplicationDetails.TabName_AR.CurrentValue = ApplicationDetails.TabName_AR.FormValue
            ApplicationDetails.TabName_EN.CurrentValue = ApplicationDetails.TabName_EN.FormValue
            ApplicationDetails.PhotoCaption_AR.CurrentValue = ApplicationDetails.PhotoCaption_AR.FormValue
            ApplicationDetails.PhotoCaption_EN.CurrentValue = ApplicationDetails.PhotoCaption_EN.FormValue
            ApplicationDetails.Description_AR.CurrentValue = ApplicationDetails.Description_AR.FormValue
            ApplicationDetails.Description_EN.CurrentValue = ApplicationDetails.Description_EN.FormValue
            ApplicationDetails.Sort.CurrentValue = ApplicationDetails.Sort.FormValue
            ApplicationDetails.Show.CurrentValue = ApplicationDetails.Show.FormValue
            ApplicationDetails.UserID_Add.CurrentValue = ApplicationDetails.UserID_Add.FormValue
            ApplicationDetails.Date_Add.CurrentValue = ApplicationDetails.Date_Add.FormValue
            ApplicationDetails.Date_Add.CurrentValue = ew_UnformatDateTime(ApplicationDetails.Date_Add.CurrentValue, 11)
            ApplicationDetails.DetailsID.CurrentValue = ApplicationDetails.DetailsID.FormValue
        End Sub

        '
        ' Load row based on key values
        '
        Public Function LoadRow() As Boolean
            ' The filter comes from the stored key, and Row_Selecting may change it by reference
            ' before it becomes the current filter. Only the first returned row is used. Any
            ' exception gives False, and the Finally block closes the temporary reader on every
            ' path.
            Dim RsRow As System.Data.SqlClient.SqlDataReader = Nothing
            Dim sFilter As String = ApplicationDetails.KeyFilter

            ' Call Row Selecting event
            ApplicationDetails.Row_Selecting(sFilter)

            ' Load SQL based on filter
            ApplicationDetails.CurrentFilter = sFilter
            Dim sSql As String = ApplicationDetails.SQL
            Try
                RsRow = Conn.GetTempDataReader(sSql)
                If Not RsRow.Read() Then
                    LoadRow = False
                Else

                    ' Call Row Selected event
                    LoadRowValues(RsRow)
                    LoadRow = True
                End If

            Catch
                LoadRow = False

            Finally
                Conn.CloseTempDataReader()
            End Try
        End Function

        '
        ' Load a row from dataset or dr
        '
        Public Sub LoadRowValues(ByRef dr As System.Data.SqlClient.SqlDataReader)
            ' The current reader row is turned into a dictionary, and the Row_Selected event
            ' receives it before its values are copied into the fields. Show is normalized through
            ' ew_ConvertToBool to "1" or "0", matching the option values RenderRow builds. Photo
            ' goes to the upload's DbValue, not to a plain field value.
            If dr Is Nothing Then Exit Sub
            Dim rs As OrderedDictionary = Conn.GetRow(dr)
            ApplicationDetails.Row_Selected(rs)
            ApplicationDetails.DetailsID.DbValue = rs("DetailsID")
            ApplicationDetails.ApplicationID.DbValue = rs("ApplicationID")
            ApplicationDetails.Tittle_AR.DbValue = rs("Tittle_AR")
            ApplicationDetails.Tittle_EN.DbValue = rs("Tittle_EN")
            ApplicationDetails.TabName_AR.DbValue = rs("TabName_AR")
            ApplicationDetails.TabName_EN.DbValue = rs("TabName_EN")
            ApplicationDetails.Photo.Upload.DbValue = rs("Photo")
            ApplicationDetails.PhotoCaption_AR.DbValue = rs("PhotoCaption_AR")
            ApplicationDetails.PhotoCaption_EN.DbValue = rs("PhotoCaption_EN")
            ApplicationDetails.Description_AR.DbValue = rs("Description_AR")
            ApplicationDetails.Description_EN.DbValue = rs("Description_EN")
            ApplicationDetails.Sort.DbValue = rs("Sort")
            ApplicationDetails.Show.DbValue = IIf(ew_ConvertToBool(rs("Show")), "1", "0")
            ApplicationDetails.UserID_Add.DbValue = rs("UserID_Add")
            ApplicationDetails.Date_Add.DbValue = rs("Date_Add")
            ApplicationDetails.UserID_Edit.DbValue = rs("UserID_Edit")
            ApplicationDetails.Date_Edit.DbValue = rs("Date_Edit")
        End Sub

        '
        ' Load old record
        '
        Public Function LoadOldRecord() As Boolean

            ' Load old recordset
            Dim bValidKey As Boolean = True
            ' The key comes from the table object's stored key, which Page_Main sets from the
            ' query string. With no key, the result is False and OldRecordset is Nothing. With a
            ' key and a matching row, the values are loaded and the result is True. With a key but
            ' no row, the code still falls through to return True.
            If ew_NotEmpty(ApplicationDetails.GetKey("DetailsID")) Then
                ApplicationDetails.DetailsID.CurrentValue = ApplicationDetails.GetKey("DetailsID") ' DetailsID
            Else
                bValidKey = False
            End If
            If bValidKey Then
                ApplicationDetails.CurrentFilter = ApplicationDetails.KeyFilter
                Dim sSql As String = ApplicationDetails.SQL
                OldRecordset = Conn.GetTempDataReader(sSql)
                If Not OldRecordset Is Nothing AndAlso OldRecordset.Read Then
                    LoadRowValues(OldRecordset) ' Load row values
                    Return True
                End If
            Else
                OldRecordset = Nothing
            End If
            Return bValidKey
        End Function

        '
        ' Render row values based on field settings
        '
        Public Sub RenderRow()

            ' Call Row Rendering event
            ApplicationDetails.Row_Rendering()


            '*********************************************************
            '  Common render codes for all row types
            '  Note: 
            '	 To ignore an attribute, insert '<Attribute>.ViewCustomAttributes = ""'
            '  To create a custom view tag, replace the 'ViewValue' content with the HTML tag, 
            '	 e.g. 'This is a <div style="color:Red">sample</div> text.'
            '  To customize the cell attributes for HREF, insert  
            '	 '<Field>.CellHrefValue = "onmouseover=""...""' between ' *** and ' ***,
            '*********************************************************

            If ApplicationDetails.RowType = EW_ROWTYPE_VIEW Then ' View row
                ' ApplicationID

                If ew_NotEmpty(ApplicationDetails.ApplicationID.CurrentValue) Then
                    ' View-row rendering. The id is shown as the matching application name, and
                    ' the raw id is shown when no row matches. An empty id renders as DBNull. The
                    ' temporary reader is closed before the next lookup reuses the connection.
                    sFilterWrk = "[ApplicationID] = " & ew_AdjustSql(ApplicationDetails.ApplicationID.CurrentValue)
                    sSqlWrk = "SELECT [ApplicationName] FROM [dbo].[Application]"
                    sWhereWrk = ""
                    If sFilterWrk <> "" Then
                        If sWhereWrk <> "" Then sWhereWrk = sWhereWrk & " AND "
                        sWhereWrk = sWhereWrk & "(" & sFilterWrk & ")"
                    End If
                    If sWhereWrk <> "" Then sSqlWrk = sSqlWrk & " WHERE " & sWhereWrk
                    sSqlWrk = sSqlWrk & " ORDER BY [ApplicationName] Asc"
                    drWrk = Conn.GetTempDataReader(sSqlWrk)
                    If drWrk.Read() Then
                        ApplicationDetails.ApplicationID.ViewValue = drWrk("ApplicationName")
                    Else
                        ApplicationDetails.ApplicationID.ViewValue = ApplicationDetails.ApplicationID.CurrentValue
                    End If
                    Conn.CloseTempDataReader()
                Else
                    ApplicationDetails.ApplicationID.ViewValue = System.DBNull.Value
                End If
                ApplicationDetails.ApplicationID.ViewCustomAttributes = ""

                ' Tittle_AR
                ApplicationDetails.Tittle_AR.ViewValue = ApplicationDetails.Tittle_AR.CurrentValue
                ApplicationDetails.Tittle_AR.ViewCustomAttributes = ""

                ' Tittle_EN
                ApplicationDetails.Tittle_EN.ViewValue = ApplicationDetails.Tittle_EN.CurrentValue
                ApplicationDetails.Tittle_EN.ViewCustomAttributes = ""

                ' TabName_AR
                ApplicationDetails.TabName_AR.ViewValue = ApplicationDetails.TabName_AR.CurrentValue
                ApplicationDetails.TabName_AR.ViewCustomAttributes = ""

                ' TabName_EN
                ApplicationDetails.TabName_EN.ViewValue = ApplicationDetails.TabName_EN.CurrentValue
                ApplicationDetails.TabName_EN.ViewCustomAttributes = ""

                ' Photo
                If Not IsDBNull(ApplicationDetails.Photo.Upload.DbValue) Then
                    ' In view mode the photo shows its stored file name, or an empty string when
                    ' the database value is DBNull.
                    ApplicationDetails.Photo.ViewValue = ApplicationDetails.Photo.Upload.DbValue
                Else
                    ApplicationDetails.Photo.ViewValue = ""
                End If
                ApplicationDetails.Photo.ViewCustomAttributes = ""

                ' PhotoCaption_AR
                ApplicationDetails.PhotoCaption_AR.ViewValue = ApplicationDetails.PhotoCaption_AR.CurrentValue
                ApplicationDetails.PhotoCaption_AR.ViewCustomAttributes = ""

                ' PhotoCaption_EN
                ApplicationDetails.PhotoCaption_EN.ViewValue = ApplicationDetails.PhotoCaption_EN.CurrentValue
                ApplicationDetails.PhotoCaption_EN.ViewCustomAttributes = ""

                ' Description_AR
                ApplicationDetails.Description_AR.ViewValue = ApplicationDetails.Description_AR.CurrentValue
                ApplicationDetails.Description_AR.ViewCustomAttributes = ""

                ' Description_EN
                ApplicationDetails.Description_EN.ViewValue = ApplicationDetails.Description_EN.CurrentValue
                ApplicationDetails.Description_EN.ViewCustomAttributes = ""

                ' Sort
                ApplicationDetails.Sort.ViewValue = ApplicationDetails.Sort.CurrentValue
                ApplicationDetails.Sort.ViewCustomAttributes = ""

                ' Show
                If Convert.ToString(ApplicationDetails.Show.CurrentValue) = "1" Then
                    ' A value of exactly "1" shows caption tag 1, or "Y" when that caption is
                    ' empty. Any other value, such as "0" or DBNull, shows caption tag 2, or "N".
                    ApplicationDetails.Show.ViewValue = IIf(ApplicationDetails.Show.FldTagCaption(1) <> "", ApplicationDetails.Show.FldTagCaption(1), "Y")
                Else
                    ApplicationDetails.Show.ViewValue = IIf(ApplicationDetails.Show.FldTagCaption(2) <> "", ApplicationDetails.Show.FldTagCaption(2), "N")
                End If
                ApplicationDetails.Show.ViewCustomAttributes = ""

                ' UserID_Add
                If ew_NotEmpty(ApplicationDetails.UserID_Add.CurrentValue) Then
                    ' Shows the adding user's full name in place of the stored id, with the raw id
                    ' as fallback when no user row matches.
                    sFilterWrk = "[UserID] = " & ew_AdjustSql(ApplicationDetails.UserID_Add.CurrentValue)
                    sSqlWrk = "SELECT [FullName] FROM [dbo].[Users]"
                    sWhereWrk = ""
                    If sFilterWrk <> "" Then
                        If sWhereWrk <> "" Then sWhereWrk = sWhereWrk & " AND "
                        sWhereWrk = sWhereWrk & "(" & sFilterWrk & ")"
                    End If
                    If sWhereWrk <> "" Then sSqlWrk = sSqlWrk & " WHERE " & sWhereWrk
                    drWrk = Conn.GetTempDataReader(sSqlWrk)
                    If drWrk.Read() Then
                        ApplicationDetails.UserID_Add.ViewValue = drWrk("FullName")
                    Else
                        ApplicationDetails.UserID_Add.ViewValue = ApplicationDetails.UserID_Add.CurrentValue
                    End If
                    Conn.CloseTempDataReader()
                Else
                    ApplicationDetails.UserID_Add.ViewValue = System.DBNull.Value
                End If
                ApplicationDetails.UserID_Add.ViewCustomAttributes = ""

                ' Date_Add
                ApplicationDetails.Date_Add.ViewValue = ApplicationDetails.Date_Add.CurrentValue
                ' Both date fields are formatted with code 11, the same code used to unformat
                ' posted dates.
                ApplicationDetails.Date_Add.ViewValue = ew_FormatDateTime(ApplicationDetails.Date_Add.ViewValue, 11)
                ApplicationDetails.Date_Add.ViewCustomAttributes = ""

                ' UserID_Edit
                If ew_NotEmpty(ApplicationDetails.UserID_Edit.CurrentValue) Then
                    ' Same name lookup as for the adding user, applied to the last editing user.
                    sFilterWrk = "[UserID] = " & ew_AdjustSql(ApplicationDetails.UserID_Edit.CurrentValue)
                    sSqlWrk = "SELECT [FullName] FROM [dbo].[Users]"
                    sWhereWrk = ""
                    If sFilterWrk <> "" Then
                        If sWhereWrk <> "" Then sWhereWrk = sWhereWrk & " AND "
                        sWhereWrk = sWhereWrk & "(" & sFilterWrk & ")"
                    End If
                    If sWhereWrk <> "" Then sSqlWrk = sSqlWrk & " WHERE " & sWhereWrk
                    drWrk = Conn.GetTempDataReader(sSqlWrk)
                    If drWrk.Read() Then
                        ApplicationDetails.UserID_Edit.ViewValue = drWrk("FullName")
                    Else
                        ApplicationDetails.UserID_Edit.ViewValue = ApplicationDetails.UserID_Edit.CurrentValue
                    End If
                    Conn.CloseTempDataReader()
                Else
                    ApplicationDetails.UserID_Edit.ViewValue = System.DBNull.Value
                End If
                ApplicationDetails.UserID_Edit.ViewCustomAttributes = ""

                ' Date_Edit
                ApplicationDetails.Date_Edit.ViewValue = ApplicationDetails.Date_Edit.CurrentValue
                ApplicationDetails.Date_Edit.ViewValue = ew_FormatDateTime(ApplicationDetails.Date_Edit.ViewValue, 11)
                ApplicationDetails.Date_Edit.ViewCustomAttributes = ""

                ' ApplicationID
                ApplicationDetails.ApplicationID.LinkCustomAttributes = ""
                ApplicationDetails.ApplicationID.HrefValue = ""
                ApplicationDetails.ApplicationID.TooltipValue = ""

                ' Tittle_AR
                ApplicationDetails.Tittle_AR.LinkCustomAttributes = ""
                ApplicationDetails.Tittle_AR.HrefValue = ""
                ApplicationDetails.Tittle_AR.TooltipValue = ""

                ' Tittle_EN
                ApplicationDetails.Tittle_EN.LinkCustomAttributes = ""
                ApplicationDetails.Tittle_EN.HrefValue = ""
                ApplicationDetails.Tittle_EN.TooltipValue = ""

                ' TabName_AR
                ApplicationDetails.TabName_AR.LinkCustomAttributes = ""
                ApplicationDetails.TabName_AR.HrefValue = ""
                ApplicationDetails.TabName_AR.TooltipValue = ""

                ' TabName_EN
                ApplicationDetails.TabName_EN.LinkCustomAttributes = ""
                ApplicationDetails.TabName_EN.HrefValue = ""
                ApplicationDetails.TabName_EN.TooltipValue = ""

                ' Photo
                ApplicationDetails.Photo.LinkCustomAttributes = ""
                If Not IsDBNull(ApplicationDetails.Photo.Upload.DbValue) Then
                    ' The link is the upload folder followed by the view value, or by the current
                    ' value when the view value is empty, and it opens in a new window. When
                    ' exporting, it is turned into a full URL.
                    ApplicationDetails.Photo.HrefValue = ew_UploadPathEx(False, ApplicationDetails.Photo.UploadPath) & IIf(ew_NotEmpty(ApplicationDetails.Photo.ViewValue), Convert.ToString(ApplicationDetails.Photo.ViewValue), Convert.ToString(ApplicationDetails.Photo.CurrentValue))
                    ApplicationDetails.Photo.LinkAttrs("target") = "_blank"
                    If ApplicationDetails.Export <> "" Then ApplicationDetails.Photo.HrefValue = ew_ConvertFullUrl(Convert.ToString(ApplicationDetails.Photo.HrefValue))
                Else
                    ApplicationDetails.Photo.HrefValue = ""
                End If
                ApplicationDetails.Photo.TooltipValue = ""

                ' PhotoCaption_AR
                ApplicationDetails.PhotoCaption_AR.LinkCustomAttributes = ""
                ApplicationDetails.PhotoCaption_AR.HrefValue = ""
                ApplicationDetails.PhotoCaption_AR.TooltipValue = ""

                ' PhotoCaption_EN
                ApplicationDetails.PhotoCaption_EN.LinkCustomAttributes = ""
                ApplicationDetails.PhotoCaption_EN.HrefValue = ""
                ApplicationDetails.PhotoCaption_EN.TooltipValue = ""

                ' Description_AR
                ApplicationDetails.Description_AR.LinkCustomAttributes = ""
                ApplicationDetails.Description_AR.HrefValue = ""
                ApplicationDetails.Description_AR.TooltipValue = ""

                ' Description_EN
                ApplicationDetails.Description_EN.LinkCustomAttributes = ""
                ApplicationDetails.Description_EN.HrefValue = ""
                ApplicationDetails.Description_EN.TooltipValue = ""

                ' Sort
                ApplicationDetails.Sort.LinkCustomAttributes = ""
                ApplicationDetails.Sort.HrefValue = ""
                ApplicationDetails.Sort.TooltipValue = ""

                ' Show
                ApplicationDetails.Show.LinkCustomAttributes = ""
                ApplicationDetails.Show.HrefValue = ""
                ApplicationDetails.Show.TooltipValue = ""

                ' UserID_Add
                ApplicationDetails.UserID_Add.LinkCustomAttributes = ""
                ApplicationDetails.UserID_Add.HrefValue = ""
                ApplicationDetails.UserID_Add.TooltipValue = ""

                ' Date_Add
                ApplicationDetails.Date_Add.LinkCustomAttributes = ""
                ApplicationDetails.Date_Add.HrefValue = ""
                ApplicationDetails.Date_Add.TooltipValue = ""

            ElseIf ApplicationDetails.RowType = EW_ROWTYPE_ADD Then ' Add row

                ' ApplicationID
                ApplicationDetails.ApplicationID.EditCustomAttributes = ""

                ' In add mode, a master key held in session (set by SetUpMasterParms) fixes the
                ' application. The field then takes that value and shows the application name
                ' instead of a choice list.
                If ew_NotEmpty(ApplicationDetails.ApplicationID.SessionValue) Then
                    ApplicationDetails.ApplicationID.CurrentValue = ApplicationDetails.ApplicationID.SessionValue
                    If ew_NotEmpty(ApplicationDetails.ApplicationID.CurrentValue) Then
                        sFilterWrk = "[ApplicationID] = '" & ew_AdjustSql(ApplicationDetails.ApplicationID.CurrentValue) & "'"
                        sSqlWrk = "SELECT [ApplicationName] FROM [dbo].[Application]"
                        sWhereWrk = ""
                        If sFilterWrk <> "" Then
                            If sWhereWrk <> "" Then sWhereWrk = sWhereWrk & " AND "
                            sWhereWrk = sWhereWrk & "(" & sFilterWrk & ")"
                        End If
                        If sWhereWrk <> "" Then sSqlWrk = sSqlWrk & " WHERE " & sWhereWrk
                        sSqlWrk = sSqlWrk & " ORDER BY [ApplicationName] Asc"
                        drWrk = Conn.GetTempDataReader(sSqlWrk)
                        If drWrk.Read() Then
                            ApplicationDetails.ApplicationID.ViewValue = drWrk("ApplicationName")
                        Else
                            ApplicationDetails.ApplicationID.ViewValue = ApplicationDetails.ApplicationID.CurrentValue
                        End If
                        Conn.CloseTempDataReader()
                    Else
                        ApplicationDetails.ApplicationID.ViewValue = System.DBNull.Value
                    End If
                    ApplicationDetails.ApplicationID.ViewCustomAttributes = ""
                Else
                    sFilterWrk = ""
                    ' Without a master key, every application is offered, sorted by name, through
                    ' the same DispFld column layout the option lists use.
                    sSqlWrk = "SELECT [ApplicationID], [ApplicationName] AS [DispFld], '' AS [Disp2Fld], '' AS [Disp3Fld], '' AS [Disp4Fld], '' AS [SelectFilterFld] FROM [dbo].[Application]"
                    sWhereWrk = ""
                    If sFilterWrk <> "" Then
                        If sWhereWrk <> "" Then sWhereWrk = sWhereWrk & " AND "
                        sWhereWrk = sWhereWrk & "(" & sFilterWrk & ")"
                    End If
                    If sWhereWrk <> "" Then sSqlWrk = sSqlWrk & " WHERE " & sWhereWrk
                    sSqlWrk = sSqlWrk & " ORDER BY [ApplicationName] Asc"
                    alwrk = Conn.GetRows(sSqlWrk)
                    odwrk = New OrderedDictionary
                    odwrk.Add("0", "")
                    odwrk.Add("1", Language.Phrase("PleaseSelect"))
                    ' The placeholder entry goes first. Its stored value is empty and its text is
                    ' the "PleaseSelect" phrase, so an untouched choice posts an empty
                    ' ApplicationID and fails the required check in ValidateForm.
                    alwrk.Insert(0, odwrk)
                    ApplicationDetails.ApplicationID.EditValue = alwrk
                End If

                ' Tittle_AR
                ApplicationDetails.Tittle_AR.EditCustomAttributes = ""
                ' Text fields are HTML-encoded for the edit boxes, so characters such as < and
                ' quotes reach the page as entities. A restored form post shows the user's text
                ' unchanged.
                ApplicationDetails.Tittle_AR.EditValue = ew_HtmlEncode(ApplicationDetails.Tittle_AR.CurrentValue)

                ' Tittle_EN
                ApplicationDetails.Tittle_EN.EditCustomAttributes = ""
                ApplicationDetails.Tittle_EN.EditValue = ew_HtmlEncode(ApplicationDetails.Tittle_EN.CurrentValue)

                ' TabName_AR
                ApplicationDetails.TabName_AR.EditCustomAttributes = ""
                ApplicationDetails.TabName_AR.EditValue = ew_HtmlEncode(ApplicationDetails.TabName_AR.CurrentValue)

                ' TabName_EN
                ApplicationDetails.TabName_EN.EditCustomAttributes = ""
                ApplicationDetails.TabName_EN.EditValue = ew_HtmlEncode(ApplicationDetails.TabName_EN.CurrentValue)

                ' Photo
                ApplicationDetails.Photo.EditCustomAttributes = ""
                ' The photo edit value is the stored file name, or empty when the database value
                ' is DBNull, as it is for a blank add form.
                If Not IsDBNull(ApplicationDetails.Photo.Upload.DbValue) Then
                    ApplicationDetails.Photo.EditValue = ApplicationDetails.Photo.Upload.DbValue
                Else
                    ApplicationDetails.Photo.EditValue = ""
                End If

                ' PhotoCaption_AR
                ApplicationDetails.PhotoCaption_AR.EditCustomAttributes = ""
                ApplicationDetails.PhotoCaption_AR.EditValue = ew_HtmlEncode(ApplicationDetails.PhotoCaption_AR.CurrentValue)

                ' PhotoCaption_EN
                ApplicationDetails.PhotoCaption_EN.EditCustomAttributes = ""
                ApplicationDetails.PhotoCaption_EN.EditValue = ew_HtmlEncode(ApplicationDetails.PhotoCaption_EN.CurrentValue)

                ' Description_AR
                ApplicationDetails.Description_AR.EditCustomAttributes = ""
                ApplicationDetails.Description_AR.EditValue = ew_HtmlEncode(ApplicationDetails.Description_AR.CurrentValue)

                ' Description_EN
                ApplicationDetails.Description_EN.EditCustomAttributes = ""
                ApplicationDetails.Description_EN.EditValue = ew_HtmlEncode(ApplicationDetails.Description_EN.CurrentValue)

                ' Sort
                ApplicationDetails.Sort.EditCustomAttributes = ""
                ApplicationDetails.Sort.EditValue = ew_HtmlEncode(ApplicationDetails.Sort.CurrentValue)

                ' Show
                ApplicationDetails.Show.EditCustomAttributes = ""
                ' Two fixed options, "1" with caption tag 1 or "Yes", and "0" with caption tag 2
                ' or "No". These are the same values LoadRowValues and LoadDefaultValues produce.
                alwrk = New ArrayList
                odwrk = New OrderedDictionary
                odwrk.Add("0", "1")
                odwrk.Add("1", IIf(ew_NotEmpty(ApplicationDetails.Show.FldTagCaption(1)), ApplicationDetails.Show.FldTagCaption(1), "Yes"))
                alwrk.Add(odwrk)
                odwrk = New OrderedDictionary
                odwrk.Add("0", "0")
                odwrk.Add("1", IIf(ew_NotEmpty(ApplicationDetails.Show.FldTagCaption(2)), ApplicationDetails.Show.FldTagCaption(2), "No"))
                alwrk.Add(odwrk)
                ApplicationDetails.Show.EditValue = alwrk

                ' ApplicationID
                ApplicationDetails.ApplicationID.HrefValue = ""

                ' Tittle_AR
                ApplicationDetails.Tittle_AR.HrefValue = ""

                ' Tittle_EN
                ApplicationDetails.Tittle_EN.HrefValue = ""

                ' TabName_AR
                ApplicationDetails.TabName_AR.HrefValue = ""

                ' TabName_EN
                ApplicationDetails.TabName_EN.HrefValue = ""

                ' Photo
                If Not IsDBNull(ApplicationDetails.Photo.Upload.DbValue) Then
                    ' Same link rule as the view branch, except that the edit value takes the
                    ' place of the view value.
                    ApplicationDetails.Photo.HrefValue = ew_UploadPathEx(False, ApplicationDetails.Photo.UploadPath) & IIf(ew_NotEmpty(ApplicationDetails.Photo.EditValue), Convert.ToString(ApplicationDetails.Photo.EditValue), Convert.ToString(ApplicationDetails.Photo.CurrentValue))
                    ApplicationDetails.Photo.LinkAttrs("target") = "_blank"
                    If ApplicationDetails.Export <> "" Then ApplicationDetails.Photo.HrefValue = ew_ConvertFullUrl(Convert.ToString(ApplicationDetails.Photo.HrefValue))
                Else
                    ApplicationDetails.Photo.HrefValue = ""
                End If

                ' PhotoCaption_AR
                ApplicationDetails.PhotoCaption_AR.HrefValue = ""

                ' PhotoCaption_EN
                ApplicationDetails.PhotoCaption_EN.HrefValue = ""

                ' Description_AR
                ApplicationDetails.Description_AR.HrefValue = ""

                ' Description_EN
                ApplicationDetails.Description_EN.HrefValue = ""

                ' Sort
                ApplicationDetails.Sort.HrefValue = ""

                ' Show
                ApplicationDetails.Show.HrefValue = ""

                ' UserID_Add
                ApplicationDetails.UserID_Add.HrefValue = ""

                ' Date_Add
                ApplicationDetails.Date_Add.HrefValue = ""
            End If
            ' Field titles are set up only for input rows. The Row_Rendered event fires for every
            ' row type except aggregate initialization.
            If ApplicationDetails.RowType = EW_ROWTYPE_ADD OrElse ApplicationDetails.RowType = EW_ROWTYPE_EDIT OrElse ApplicationDetails.RowType = EW_ROWTYPE_SEARCH Then ' Add / Edit / Search row
                ApplicationDetails.SetupFieldTitles()
            End If

            ' Call Row Rendered event
            If ApplicationDetails.RowType <> EW_ROWTYPE_AGGREGATEINIT Then
                ApplicationDetails.Row_Rendered()
            End If
        End Sub

        '
        ' Validate form
        '
        Public Function ValidateForm() As Boolean

            ' Initialize form error message
            gsFormError = ""

            ' Check extended file extension
            If Not ew_CheckFileType(ApplicationDetails.Photo.Upload.FileName) Then
                ' gsFormError is a shared buffer cleared above. Every failed check appends to it
                ' through ew_AddMessage, so all problems are reported together instead of stopping
                ' at the first.
                ew_AddMessage(gsFormError, Language.Phrase("WrongFileType"))
            End If

            ' Check file size
            If ApplicationDetails.Photo.Upload.FileSize > 2000000 Then
                ' The limit is 2000000 in the units of Upload.FileSize. A file of 2000001 gets the
                ' "MaxFileSize" phrase with "%s" replaced by "2000000".
                ew_AddMessage(gsFormError, Language.Phrase("MaxFileSize").Replace("%s", Convert.ToString(2000000)))
            End If

            ' Check if required fields
            If ew_Empty(ApplicationDetails.ApplicationID.FormValue) Then
                ' ApplicationID, Tittle_AR, TabName_AR and Sort are the required fields. Each
                ' missing one adds the "EnterRequiredField" phrase followed by the field's
                ' caption.
                ew_AddMessage(gsFormError, Language.Phrase("EnterRequiredField") & " - " & ApplicationDetails.ApplicationID.FldCaption)
            End If
            If ew_Empty(ApplicationDetails.Tittle_AR.FormValue) Then
                ew_AddMessage(gsFormError, Language.Phrase("EnterRequiredField") & " - " & ApplicationDetails.Tittle_AR.FldCaption)
            End If
            If ew_Empty(ApplicationDetails.TabName_AR.FormValue) Then
                ew_AddMessage(gsFormError, Language.Phrase("EnterRequiredField") & " - " & ApplicationDetails.TabName_AR.FldCaption)
            End If
            If ew_Empty(ApplicationDetails.Sort.FormValue) Then
                ew_AddMessage(gsFormError, Language.Phrase("EnterRequiredField") & " - " & ApplicationDetails.Sort.FldCaption)
            End If

            ' Check number type
            If Not ew_CheckInteger(ApplicationDetails.Sort.FormValue) Then
                ' Sort must also pass the integer check, which reports the field's own error
                ' message.
                ew_AddMessage(gsFormError, ApplicationDetails.Sort.FldErrMsg)
            End If

            ' Return validate result
            Dim bValid As Boolean = ew_Empty(gsFormError)

            ' Call Form_CustomValidate event
            Dim sFormCustomError As String = ""
            ' Because AndAlso short-circuits, the custom validation hook runs only when the
            ' built-in checks passed. Any text it returns is appended to gsFormError either way.
            bValid = bValid AndAlso Form_CustomValidate(sFormCustomError)
            ew_AddMessage(gsFormError, sFormCustomError)
            Return bValid
        End Function

        '
        ' Add record
        '
        Public Function AddRow(ByVal RsOld As OrderedDictionary) As Boolean
            ' The new row is built as a dictionary. Each plain field goes through SetDbValue with
            ' DBNull as its default, so only the fields listed here and the generated DetailsID
            ' reach Insert.
            Dim bInsertRow As Boolean
            Dim RsNew As New OrderedDictionary

            Try

                ' Field ApplicationID
                ApplicationDetails.ApplicationID.SetDbValue(RsNew, ApplicationDetails.ApplicationID.CurrentValue, System.DBNull.Value, False)

                ' Field Tittle_AR
                ApplicationDetails.Tittle_AR.SetDbValue(RsNew, ApplicationDetails.Tittle_AR.CurrentValue, System.DBNull.Value, False)

                ' Field Tittle_EN
                ApplicationDetails.Tittle_EN.SetDbValue(RsNew, ApplicationDetails.Tittle_EN.CurrentValue, System.DBNull.Value, False)

                ' Field TabName_AR
                ApplicationDetails.TabName_AR.SetDbValue(RsNew, ApplicationDetails.TabName_AR.CurrentValue, System.DBNull.Value, False)

                ' Field TabName_EN
                ApplicationDetails.TabName_EN.SetDbValue(RsNew, ApplicationDetails.TabName_EN.CurrentValue, System.DBNull.Value, False)

                ' Field Photo
                If ApplicationDetails.Photo.Upload.Action = "1" Then
                    If Not RsOld Is Nothing Then
                        RsNew("Photo") = RsOld("Photo")
                    End If
                ElseIf ApplicationDetails.Photo.Upload.Action = "2" OrElse ApplicationDetails.Photo.Upload.Action = "3" Then
                    If IsDBNull(ApplicationDetails.Photo.Upload.Value) Then
                        RsNew("Photo") = System.DBNull.Value
                    Else
                        RsNew("Photo") = ew_UploadFileNameEx(ew_UploadPathEx(True, ApplicationDetails.Photo.UploadPath), ApplicationDetails.Photo.Upload.FileName)
                    End If
                End If

                ' Field PhotoCaption_AR
                ApplicationDetails.PhotoCaption_AR.SetDbValue(RsNew, ApplicationDetails.PhotoCaption_AR.CurrentValue, System.DBNull.Value, False)

                ' Field PhotoCaption_EN
                ApplicationDetails.PhotoCaption_EN.SetDbValue(RsNew, ApplicationDetails.PhotoCaption_EN.CurrentValue, System.DBNull.Value, False)

                ' Field Description_AR
                ApplicationDetails.Description_AR.SetDbValue(RsNew, ApplicationDetails.Description_AR.CurrentValue, System.DBNull.Value, False)

                ' Field Description_EN
                ApplicationDetails.Description_EN.SetDbValue(RsNew, ApplicationDetails.Description_EN.CurrentValue, System.DBNull.Value, False)

                ' Field Sort
                ApplicationDetails.Sort.SetDbValue(RsNew, ApplicationDetails.Sort.CurrentValue, System.DBNull.Value, False)

                ' Field Show
                ApplicationDetails.Show.SetDbValue(RsNew, ew_ConvertToBool(ApplicationDetails.Show.CurrentValue), System.DBNull.Value, False)

                ' UserID_Add
                ApplicationDetails.UserID_Add.DbValue = CurrentUserID() ' Set to current user id
                ' The adding user and the add time are always taken from the current login and the
                ' current time, never from the posted values.
                RsNew("UserID_Add") = ApplicationDetails.UserID_Add.DbValue

                ' Date_Add
                ApplicationDetails.Date_Add.DbValue = ew_CurrentDateTime()
                RsNew("Date_Add") = ApplicationDetails.Date_Add.DbValue
            Catch e As Exception
                ' An error while building the row returns at once. The photo session data stays in
                ' place, because the RemoveFromSession call at the end is not reached on this
                ' path.
                FailureMessage = e.Message
                Return False
            End Try

            ' Call Row Inserting event
            bInsertRow = ApplicationDetails.Row_Inserting(RsOld, RsNew)
            ' Row_Inserting can veto the insert. When it allows it, the upload is written under
            ' the name chosen for RsNew("Photo"). If that upload has the same name as the stored
            ' file, the file is overwritten and DbValue is cleared, so the delete below does not
            ' remove the file just written.
            If bInsertRow Then
                If Not IsDBNull(ApplicationDetails.Photo.Upload.Value) Then
                    If ew_SameText(ApplicationDetails.Photo.Upload.FileName, ApplicationDetails.Photo.Upload.DbValue) Then
                        ApplicationDetails.Photo.Upload.SaveToFile(ApplicationDetails.Photo.UploadPath, RsNew("Photo"), True)
                        ApplicationDetails.Photo.Upload.DbValue = ""
                    Else
                        ApplicationDetails.Photo.Upload.SaveToFile(ApplicationDetails.Photo.UploadPath, RsNew("Photo"), False)
                    End If
                End If
                If ApplicationDetails.Photo.Upload.Action = "2" OrElse ApplicationDetails.Photo.Upload.Action = "3" Then
                    If ew_NotEmpty(ApplicationDetails.Photo.Upload.DbValue) Then
                        ' For a replace or remove action, the previously stored file is deleted
                        ' after the new one has been saved.
                        ew_DeleteFile(ew_UploadPathEx(True, ApplicationDetails.Photo.UploadPath) & ApplicationDetails.Photo.Upload.DbValue)
                    End If
                End If

                ' Insert row
                Try
                    ' A database error becomes the failure message. The uploaded file written
                    ' above stays on disk.
                    ApplicationDetails.Insert(RsNew)
                    AddRow = True
                Catch ex As Exception
                    FailureMessage = ex.Message
                    AddRow = False
                End Try
            Else
                ' A cancel message set by the event is shown once and then cleared. Otherwise the
                ' generic "InsertCancelled" phrase is used.
                If ApplicationDetails.CancelMessage <> "" Then
                    FailureMessage = ApplicationDetails.CancelMessage
                    ApplicationDetails.CancelMessage = ""
                Else
                    FailureMessage = Language.Phrase("InsertCancelled")
                End If
                AddRow = False
            End If
            If AddRow Then
                ' The identity value generated by the insert is read back and put into RsNew, so
                ' Row_Inserted sees the new DetailsID.
                ApplicationDetails.DetailsID.DbValue = Conn.GetLastInsertId()
                RsNew("DetailsID") = ApplicationDetails.DetailsID.DbValue
            End If

            ' Call Row Inserted event
            If AddRow Then
                ApplicationDetails.Row_Inserted(RsOld, RsNew)
            End If
            ' The upload's session data is dropped after every insert attempt that got past row
            ' building, whether it succeeded, failed or was vetoed.
            ApplicationDetails.Photo.Upload.RemoveFromSession()
        End Function

        '
        ' Set up master/detail based on QueryString
        '
        Public Sub SetUpMasterParms()
            Dim bValidMaster As Boolean = False

            ' Get the keys for master table
            Dim sMasterTblVar As String = ""
            ' Only "showmaster=Application" with a numeric ApplicationID in the query string
            ' counts as a valid master. The id is copied to the application table, to this table's
            ' field, and to its session value, which RenderRow uses to lock the field.
            If ew_Get("showmaster") <> "" Then
                sMasterTblVar = ew_Get("showmaster")
                If sMasterTblVar = "" Then
                    bValidMaster = True
                    DbMasterFilter = ""
                    DbDetailFilter = ""
                End If
                If sMasterTblVar = "Application" Then
                    bValidMaster = True
                    If ew_Get("ApplicationID") <> "" Then
                        Application.ApplicationID.QueryStringValue = ew_Get("ApplicationID")
                        ApplicationDetails.ApplicationID.QueryStringValue = Application.ApplicationID.QueryStringValue
                        ApplicationDetails.ApplicationID.SessionValue = ApplicationDetails.ApplicationID.QueryStringValue
                        If Not IsNumeric(Application.ApplicationID.QueryStringValue) Then
                            bValidMaster = False
                        End If
                    Else
                        bValidMaster = False
                    End If
                End If
            End If
            If bValidMaster Then

                ' Save current master table
                ApplicationDetails.CurrentMasterTable = sMasterTblVar

                ' Clear previous master key from Session
                If sMasterTblVar <> "Application" Then
                    ' For a valid master other than Application, the stored ApplicationID session
                    ' value is cleared when the query string gave none.
                    If ApplicationDetails.ApplicationID.QueryStringValue = "" Then
                        ApplicationDetails.ApplicationID.SessionValue = ""
                    End If
                End If
            End If
            ' Both filters are refreshed from the table object on every call, whether or not a
            ' valid master was found.
            DbMasterFilter = ApplicationDetails.MasterFilter
            DbDetailFilter = ApplicationDetails.DetailFilter
        End Sub

#End Region

        ' Page Load event
        Public Sub Page_Load()
        End Sub

        ' Page Unload event
        Public Sub Page_Unload()
        End Sub

        ' Page Redirecting event
        Public Sub Page_Redirecting(ByRef url As String)
        End Sub

        ' Message Showing event
        Public Sub Message_Showing(ByRef msg As String, ByVal type As String)
        End Sub

        ' Page Data Rendering event
        Public Sub Page_DataRendering(ByRef header As String)
        End Sub

        ' Page Data Rendered event
        Public Sub Page_DataRendered(ByRef footer As String)
        End Sub

        ' Form Custom Validate event
        Public Function Form_CustomValidate(ByRef CustomError As String) As Boolean

            'Return error message in CustomError
            Return True
        End Function

    End Class
#End Region

End Class
