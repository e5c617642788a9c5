'
' Base of the site's pages: the per-request globals, the table objects, the global page events and
' the shared ew_* functions. The framework classes are nested in this class, one file each.
'
Partial Public Class AspNetMaker9_Travel_System_Centralized
    Inherits System.Web.UI.Page

    ' Name of the site: its connection string, remembered-login cookie and session keys
    Public Const EW_PROJECT_NAME As String = "Travel_System_Centralized"

    ' Row types
    Public Const EW_ROWTYPE_VIEW As Integer = 1
    Public Const EW_ROWTYPE_ADD As Integer = 2
    Public Const EW_ROWTYPE_EDIT As Integer = 3
    Public Const EW_ROWTYPE_SEARCH As Integer = 4
    Public Const EW_ROWTYPE_AGGREGATEINIT As Integer = 6

    ' File types that may be uploaded
    Public Const EW_UPLOAD_ALLOWED_FILE_EXT As String = "gif,jpg,jpeg,bmp,png"

    ' Work fields of the page's render code
    Public emptywrk As Boolean

    Public selwrk As String

    Public alwrk As ArrayList

    Public odwrk As OrderedDictionary

    ' Table objects
    Public ApplicationDetails As cApplicationDetails

    ''' <summary>
    ''' Shadows hides the inherited Page.Application (the ASP.NET application state) behind the
    ''' table object, so inside this class Application means the [dbo].[Application] table;
    ''' application state must be reached through HttpContext.Current.Application instead.
    ''' </summary>
    Public Shadows Application As cApplication

    Public Users As cUsers

    ' Per-request globals, kept in the request's items
    Private Shared Property RequestItem(ByVal name As String) As Object
        Get
            ' HttpContext.Items lasts for a single request, so the Shared properties below act as
            ' per-request globals even though Shared members are shared across every request on
            ' the server. The "ew_" prefix keeps these keys apart from other users of Items. They
            ' need HttpContext.Current, so they cannot be used off a request thread.
            Return HttpContext.Current.Items("ew_" & name)
        End Get
        Set(ByVal v As Object)
            HttpContext.Current.Items("ew_" & name) = v
        End Set
    End Property

    ''' <summary>
    ''' Nothing until something assigns it during this request. The Object coming from Items is
    ''' converted to cLanguage implicitly, which relies on Option Strict being off.
    ''' </summary>
    Public Shared Property Language() As cLanguage
        Get
            Return RequestItem("Language")
        End Get
        Set(ByVal v As cLanguage)
            RequestItem("Language") = v
        End Set
    End Property

    ''' <summary>
    ''' Nothing until assigned in this request; CurrentUserID checks for this before reading it.
    ''' </summary>
    Public Shared Property Security() As cAdvancedSecurity
        Get
            Return RequestItem("Security")
        End Get
        Set(ByVal v As cAdvancedSecurity)
            RequestItem("Security") = v
        End Set
    End Property

    ''' <summary>
    ''' cAdvancedSecurity and cApplicationDetails run their commands on Conn.Conn, so this must be
    ''' assigned, with its connection open, before those run.
    ''' </summary>
    Public Shared Property Conn() As cConnection
        Get
            Return RequestItem("Conn")
        End Get
        Set(ByVal v As cConnection)
            RequestItem("Conn") = v
        End Set
    End Property

    Public Shared Property ObjForm() As cFormObj
        Get
            Return RequestItem("ObjForm")
        End Get
        Set(ByVal v As cFormObj)
            RequestItem("ObjForm") = v
        End Set
    End Property

    Public Shared Property CurrentPage() As AspNetMakerPage
        Get
            Return RequestItem("CurrentPage")
        End Get
        Set(ByVal v As AspNetMakerPage)
            RequestItem("CurrentPage") = v
        End Set
    End Property

    Public Shared Property CurrentTable() As Object
        Get
            Return RequestItem("CurrentTable")
        End Get
        Set(ByVal v As Object)
            RequestItem("CurrentTable") = v
        End Set
    End Property

    Public Shared Property gsFormError() As String
        Get
            ' Convert.ToString turns a missing item into "", so readers see an empty string rather
            ' than Nothing before any error is set.
            Return Convert.ToString(RequestItem("gsFormError"))
        End Get
        Set(ByVal v As String)
            RequestItem("gsFormError") = v
        End Set
    End Property

    ' Global page events
    Public Sub Page_Loading()
    End Sub

    Public Sub Page_Unloaded()
    End Sub

    ' Current user id (Nothing when no one is signed in)
    Public Shared Function CurrentUserID() As Object
        ' Pages can ask for the user id before Security has been created in the request; they get
        ' Nothing instead of an exception.
        If Security Is Nothing Then Return Nothing
        Return Security.CurrentUserID
    End Function

    Public Shared Property ew_Session(ByVal name As String) As Object
        Get
            ' Reads and writes the user's session state; a key that was never set reads as
            ' Nothing.
            Return HttpContext.Current.Session(name)
        End Get
        Set(ByVal v As Object)
            HttpContext.Current.Session(name) = v
        End Set
    End Property

    Public Shared Function ew_Get(ByVal name As String) As String
        Return Convert.ToString(HttpContext.Current.Request.QueryString(name))
    End Function

    Public Shared Sub ew_Write(ByVal value As Object)
        HttpContext.Current.Response.Write(value)
    End Sub

    Public Shared Sub ew_End()
        ' Response.End stops the page by aborting the thread (ThreadAbortException), so statements
        ' after the call do not run, although Finally blocks do.
        HttpContext.Current.Response.End()
    End Sub

    ' Write headers (no caching unless asked for)
    Public Shared Sub ew_Header(ByVal cache As Boolean)
        ' NoCache must be set before any output is flushed. The content type and charset are set
        ' on every call, cached or not.
        If Not cache Then HttpContext.Current.Response.Cache.SetCacheability(HttpCacheability.NoCache)
        HttpContext.Current.Response.ContentType = "text/html"
        HttpContext.Current.Response.Charset = "utf-8"
    End Sub

    ' File name of a URL, without path or query string
    Public Shared Function ew_GetPageName(ByVal url As String) As String
        Dim s As String = Convert.ToString(url)
        ' "/app/ApplicationDetailsview.aspx?DetailsID=5" becomes "ApplicationDetailsview.aspx".
        ' When there is no "/", LastIndexOf gives -1, so +1 starts at 0 and the whole string is
        ' kept.
        If s.Contains("?") Then s = s.Substring(0, s.IndexOf("?"))
        Return s.Substring(s.LastIndexOf("/") + 1)
    End Function

    Public Shared Function ew_CurrentPage() As String
        Return ew_GetPageName(HttpContext.Current.Request.Path)
    End Function

    Public Shared Function ew_Empty(ByVal value As Object) As Boolean
        ' Nothing, DBNull and "" count as empty. Whitespace such as " " and values such as 0 or
        ' False (which become "0" and "False") do not.
        Return value Is Nothing OrElse IsDBNull(value) OrElse Convert.ToString(value) = ""
    End Function

    Public Shared Function ew_NotEmpty(ByVal value As Object) As Boolean
        Return Not ew_Empty(value)
    End Function

    Public Shared Function ew_IsArrayList(ByVal value As Object) As Boolean
        Return TypeOf value Is ArrayList
    End Function

    Public Shared Function ew_SameStr(ByVal v1 As Object, ByVal v2 As Object) As Boolean
        ' Both sides are trimmed and compared ordinally and case-sensitively. Nothing converts to
        ' "", so Nothing matches "" and "  ".
        Return String.Equals(Convert.ToString(v1).Trim(), Convert.ToString(v2).Trim())
    End Function

    Public Shared Function ew_SameText(ByVal v1 As Object, ByVal v2 As Object) As Boolean
        Return String.Equals(Convert.ToString(v1).Trim(), Convert.ToString(v2).Trim(), StringComparison.OrdinalIgnoreCase)
    End Function

    Public Shared Function ew_HtmlEncode(ByVal value As Object) As String
        Return HttpUtility.HtmlEncode(Convert.ToString(value))
    End Function

    ' Encode a value for a JavaScript string in double quotes
    Public Shared Function ew_JsEncode2(ByVal value As Object) As String
        ' Escapes quotes, backslashes and control characters but adds no surrounding quotes; the
        ' caller writes those itself.
        Return HttpUtility.JavaScriptStringEncode(Convert.ToString(value))
    End Function

    Public Shared Function ew_BtnCaption(ByVal caption As String) As String
        Return ew_HtmlEncode(caption)
    End Function

    ' Append a message, on a line of its own
    Public Shared Sub ew_AddMessage(ByRef msg As String, ByVal msgtoadd As String)
        If ew_Empty(msgtoadd) Then Exit Sub
        ' Starting from "", adding "A" gives "A", then adding "B" gives "A<br />B". An empty
        ' msgtoadd leaves msg unchanged.
        If ew_NotEmpty(msg) Then msg = msg & "<br />"
        msg = msg & msgtoadd
    End Sub

    ' Escape a value for a SQL string literal
    Public Shared Function ew_AdjustSql(ByVal value As Object) As String
        ' O'Neil becomes O''Neil. The value is also trimmed, and the caller must still write the
        ' enclosing quotes.
        Return Convert.ToString(value).Trim().Replace("'", "''")
    End Function

    Public Shared Function ew_ConvertToBool(ByVal value As Object) As Boolean
        If ew_Empty(value) Then Return False
        ' A real Boolean is returned as it is. Otherwise the trimmed, lower-cased text decides:
        ' "Y", " yes " and "-2" give True, while "no", "0", "0.0" and "abc" give False.
        If TypeOf value Is Boolean Then Return CBool(value)
        Dim s As String = Convert.ToString(value).Trim().ToLowerInvariant()
        Return s = "1" OrElse s = "y" OrElse s = "yes" OrElse s = "true" OrElse (IsNumeric(s) AndAlso Val(s) <> 0)
    End Function

    Public Shared Function ew_CheckInteger(ByVal value As Object) As Boolean
        If ew_Empty(value) Then Return True
        ' Empty values pass, so optional fields are not rejected. Otherwise only an optional sign
        ' followed by digits passes: "12", "-3" and "+7" pass, while "1.0" and " 5" fail. Length
        ' is not limited, so a number beyond Int32 or Int64 range still passes.
        Return System.Text.RegularExpressions.Regex.IsMatch(Convert.ToString(value), "^[+-]?\d+$")
    End Function

    Public Shared Function ew_CurrentDateTime() As DateTime
        ' The server's local time, not UTC.
        Return DateTime.Now
    End Function

    ' Date format 11: yyyy/mm/dd hh:mm:ss
    Private Const EW_DATE_FORMAT_11 As String = "yyyy'/'MM'/'dd HH':'mm':'ss"

    Public Shared Function ew_FormatDateTime(ByVal value As Object, ByVal format As Integer) As Object
        If Not IsDate(value) Then Return value
        ' A non-date (including Nothing) is returned unchanged. A date is always written as
        ' yyyy/MM/dd HH:mm:ss in the invariant culture, so "/" and ":" never change with the
        ' server's regional settings.
        Return CDate(value).ToString(EW_DATE_FORMAT_11, Globalization.CultureInfo.InvariantCulture)
    End Function

    ' Date format 11 back to a date
    Public Shared Function ew_UnformatDateTime(ByVal value As Object, ByVal format As Integer) As Object
        Dim dt As DateTime
        ' The inverse of ew_FormatDateTime: only text in that exact pattern becomes a DateTime.
        ' Anything else is handed back as it was passed in.
        If DateTime.TryParseExact(Convert.ToString(value), EW_DATE_FORMAT_11, Globalization.CultureInfo.InvariantCulture, Globalization.DateTimeStyles.None, dt) Then Return dt
        Return value
    End Function

    ' Upload folder: physical path or URL, with a trailing separator
    Public Shared Function ew_UploadPathEx(ByVal physical As Boolean, ByVal path As String) As String
        ' The physical branch maps "upload/" under the application root, trims any trailing
        ' separator and adds exactly one, so callers can append a file name directly. The URL
        ' branch gives the absolute virtual path, for example "/appdir/upload/".
        If physical Then Return HttpContext.Current.Server.MapPath("~/" & path).TrimEnd(IO.Path.DirectorySeparatorChar) & IO.Path.DirectorySeparatorChar
        Return VirtualPathUtility.AppendTrailingSlash(VirtualPathUtility.ToAbsolute("~/" & path))
    End Function

    Public Shared Function ew_ConvertFullUrl(ByVal url As String) As String
        ' A relative URL is resolved against the current request's URL; an absolute one comes back
        ' as it was.
        Return New Uri(HttpContext.Current.Request.Url, url).ToString()
    End Function

    ' An empty name passes; otherwise the extension must be an allowed one
    Public Shared Function ew_CheckFileType(ByVal fileName As String) As Boolean
        If ew_Empty(fileName) Then Return True
        ' "Photo.JPG" gives "jpg", which is allowed. A name without an extension gives "", which
        ' is not in the list, so it is rejected.
        Dim ext As String = IO.Path.GetExtension(fileName).TrimStart("."c).ToLowerInvariant()
        Return Array.IndexOf(EW_UPLOAD_ALLOWED_FILE_EXT.Split(","c), ext) >= 0
    End Function

    ' A file name not yet taken in the folder: name.ext, name(1).ext, name(2).ext, ...
    Public Shared Function ew_UploadFileNameEx(ByVal folder As String, ByVal fileName As String) As String
        Dim name As String = IO.Path.GetFileNameWithoutExtension(fileName)
        Dim ext As String = IO.Path.GetExtension(fileName)
        Dim result As String = fileName
        Dim i As Integer = 0
        ' If photo.jpg and photo(1).jpg already exist, the loop returns photo(2).jpg. It only
        ' checks names; nothing is reserved or created.
        Do While File.Exists(IO.Path.Combine(folder, result))
            i += 1
            result = name & "(" & i & ")" & ext
        Loop
        Return result
    End Function

    Public Shared Sub ew_DeleteFile(ByVal path As String)
        ' A missing file is not an error; the call does nothing.
        If File.Exists(path) Then File.Delete(path)
    End Sub

End Class
