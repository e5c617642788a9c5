'
' The add page's jobs, through the site that scripts/start.sh serves (requests to the running page,
' rows checked in the database through SqlClient). Each test makes its own rows.
'
Public Class PageTests

    Private Const PageUrl As String = "http://127.0.0.1:8090/Admin/ApplicationDetailsadd.aspx"

    ''' <summary>
    ''' Root must stay declared above Db. Shared fields are initialized in declaration order, and
    ''' OpenDb reads Root, which would still be Nothing if the two were swapped.
    ''' </summary>
    Private Shared ReadOnly Root As String = FindRoot()

    ''' <summary>
    ''' One connection serves every test in the class. Sql and Insert lock on it so that only one of
    ''' their commands uses it at a time.
    ''' </summary>
    Private Shared ReadOnly Db As SqlConnection = OpenDb()

    Private Shared Function FindRoot() As String
        Dim dir As String = AppDomain.CurrentDomain.BaseDirectory
        ' Walks up from the folder of the test binaries until it finds one holding src/web.config.
        ' Above the file system root GetDirectoryName gives Nothing and Path.Combine throws, so
        ' the class fails to initialize when run outside the source tree.
        Do Until File.Exists(Path.Combine(dir, "src", "web.config"))
            ' TrimEnd is needed because BaseDirectory ends in a separator.
            ' GetDirectoryName("/r/tests/bin/") gives "/r/tests/bin", which is the same folder,
            ' while after trimming it gives "/r/tests".
            dir = Path.GetDirectoryName(dir.TrimEnd(Path.DirectorySeparatorChar))
        Loop
        Return dir
    End Function

    ' The site's own connection setting
    Private Shared Function OpenDb() As SqlConnection
        Dim config As XDocument = XDocument.Load(Path.Combine(Root, "src", "web.config"))
        ' Picks the add element whose name is Travel_System_Centralized, so the tests reach the
        ' same database as the site. First throws if web.config has no such entry.
        Dim conn As New SqlConnection(config.Descendants("add").First(Function(e) e.@name = "Travel_System_Centralized").@connectionString)
        conn.Open()
        Return conn
    End Function

    ' Runs SQL with values as @p0, @p1, ...; the first column of the first row
    Private Shared Function Sql(ByVal text As String, ByVal ParamArray values() As Object) As Object
        SyncLock Db
            Dim cmd As New SqlCommand(text, Db)
            For i As Integer = 0 To values.Length - 1
                cmd.Parameters.AddWithValue("@p" & i, values(i))
            Next
            ' ExecuteScalar gives Nothing when no row comes back, as for an INSERT. It gives
            ' DBNull.Value for a null first column, which the photo-removal assertion compares
            ' against.
            Return cmd.ExecuteScalar()
        End SyncLock
    End Function

    Private Shared Function Insert(ByVal text As String, ByVal ParamArray values() As Object) As Integer
        ' The lock is held across both calls so that no other insert on the shared connection can
        ' slip in between, because @@IDENTITY gives the connection's latest identity. SyncLock is
        ' re-entrant, so the nested lock inside Sql does not block.
        SyncLock Db
            Sql(text, values)
            Return CInt(Sql("SELECT @@IDENTITY"))
        End SyncLock
    End Function

    Private Shared Function Unique() As String
        ' Ten hex characters of a fresh GUID keep user names, titles and photo files from matching
        ' rows or uploads left by earlier runs.
        Return Guid.NewGuid().ToString("N").Substring(0, 10)
    End Function

    ' A user of the level, with the add right or not (the administrator level, -1, has it)
    Private Shared Function NewUser(ByVal level As Integer, Optional ByVal permission As Integer = 1) As Integer
        ' Each call adds one permission row for the level, so each level should be used only once.
        ' Permission 9 opens the page and 8 does not (see the access test), which makes the
        ' default of 1 the add right.
        If level <> -1 Then Sql("INSERT INTO [dbo].[UserLevelPermissions] ([UserLevelID], [TableName], [Permission]) VALUES (@p0, 'ApplicationDetails', @p1)", level, permission)
        Dim name As String = "u" & Unique()
        ' @p0 fills both UserName and FullName. The fixed password pw is the one OpenBrowser sends
        ' by default.
        Return Insert("INSERT INTO [dbo].[Users] ([UserName], [Password], [FullName], [UserLevel]) VALUES (@p0, 'pw', @p0, @p1)", name, level)
    End Function

    ' A browser session: signed in by the remembered-login cookie when a user is given
    Private Shared Function OpenBrowser(Optional ByVal userID As Integer = 0, Optional ByVal password As String = "pw") As HttpClient
        Dim cookies As New CookieContainer
        ' The cookie value is built by hand: the autologin flag, the user name looked up by ID,
        ' and the password as given, unencoded. A wrong password sends the page to login.
        If userID <> 0 Then cookies.Add(New Uri(PageUrl), New Cookie("Travel_System_Centralized", "autologin=autologin&username=" & CStr(Sql("SELECT [UserName] FROM [dbo].[Users] WHERE [UserID] = @p0", userID)) & "&password=" & password))
        ' Redirects are not followed, so the tests can assert the 302 and its Location header
        ' rather than the page it points to.
        Return New HttpClient(New HttpClientHandler With {.CookieContainer = cookies, .AllowAutoRedirect = False})
    End Function

    Private Shared Function GetPage(ByVal browser As HttpClient, ByVal query As String) As HttpResponseMessage
        ' .Result blocks until the response arrives, so each test runs its requests one after
        ' another.
        Return browser.GetAsync(PageUrl & query).Result
    End Function

    Private Shared Function Body(ByVal r As HttpResponseMessage) As String
        Return r.Content.ReadAsStringAsync().Result
    End Function

    ' Posts the form: fields (name, value, ...) and an optional photo
    Private Shared Function Post(ByVal browser As HttpClient, ByVal fields As String(), Optional ByVal photoName As String = Nothing, Optional ByVal photo As Byte() = Nothing) As HttpResponseMessage
        Dim form As New MultipartFormDataContent
        form.Add(New StringContent("A"), "a_add")
        ' fields holds name, value pairs: indexes 0, 2, 4 and so on are names, and the index after
        ' each holds the value. An odd count makes fields(i + 1) throw.
        For i As Integer = 0 To fields.Length - 1 Step 2
            form.Add(New StringContent(fields(i + 1)), fields(i))
        Next
        ' The photo goes as a file part named x_Photo, with photoName as its file name. photo must
        ' be given whenever photoName is.
        If photoName IsNot Nothing Then form.Add(New ByteArrayContent(photo), "x_Photo", photoName)
        Return browser.PostAsync(PageUrl, form).Result
    End Function

    Private Shared Function NewApplication() As Integer
        Return Insert("INSERT INTO [dbo].[Application] ([ApplicationName]) VALUES (@p0)", "App " & Unique())
    End Function

    Private Shared Function NewDetail(ByVal applicationID As Integer, ByVal title As String, ByVal photo As String) As Integer
        ' Sort 7, Tittle_EN English and Show 0 are fixed here, and the copy test looks for exactly
        ' these values in the form.
        Return Insert("INSERT INTO [dbo].[ApplicationDetails] ([ApplicationID], [Tittle_AR], [Tittle_EN], [TabName_AR], [Photo], [Sort], [Show]) VALUES (@p0, @p1, 'English', 'Tab', @p2, 7, 0)", applicationID, title, photo)
    End Function

    Private Shared Function RowCount(ByVal title As String) As Integer
        Return CInt(Sql("SELECT COUNT(*) FROM [dbo].[ApplicationDetails] WHERE [Tittle_AR] = @p0", title))
    End Function

    <Fact>
    Public Sub Access_RememberedLoginSignsInAndOpensThePage()
        ' Level -1 needs no permission row, so this user gets in on the cookie alone.
        Dim r As HttpResponseMessage = GetPage(OpenBrowser(NewUser(-1)), "")
        Assert.Equal(HttpStatusCode.OK, r.StatusCode)
        Assert.Contains("<form name=""fApplicationDetailsadd""", Body(r))
    End Sub

    <Fact>
    Public Sub Access_IsRefusedWithoutSignInOrAddRight()
        Dim r As HttpResponseMessage = GetPage(OpenBrowser(), "")
        Assert.Equal(HttpStatusCode.Redirect, r.StatusCode)
        Assert.Equal("/Admin/login.aspx", r.Headers.Location.ToString())
        ' The right user with a wrong password is also sent to login, so the password in the
        ' cookie is checked.
        Assert.Equal("/Admin/login.aspx", GetPage(OpenBrowser(NewUser(-1), "wrong"), "").Headers.Location.ToString())
        ' Random.Next(100000) gives 0 to 99999, so the level falls between 100 and 100099. This
        ' keeps its permission rows apart from lower levels and, most likely, from earlier runs.
        ' level + 1 serves the second user.
        Dim level As Integer = 100 + New Random().Next(100000)
        ' Permission 8 lacks the add right, and the user is signed in, so the redirect goes to the
        ' list page rather than to login.
        r = GetPage(OpenBrowser(NewUser(level, 8)), "")
        Assert.Equal("/Admin/ApplicationDetailslist.aspx", r.Headers.Location.ToString())
        Assert.Equal(HttpStatusCode.OK, GetPage(OpenBrowser(NewUser(level + 1, 9)), "").StatusCode)
    End Sub

    <Fact>
    Public Sub BlankForm_HasEveryFieldDefaultsAndTheApplicationList()
        ' Makes sure at least one application exists and keeps its name, so the test can check
        ' that the list shows it.
        Dim name As String = CStr(Sql("SELECT [ApplicationName] FROM [dbo].[Application] WHERE [ApplicationID] = @p0", NewApplication()))
        Dim html As String = Body(GetPage(OpenBrowser(NewUser(-1)), ""))
        For Each field As String In {"ApplicationID", "Tittle_AR", "Tittle_EN", "TabName_AR", "TabName_EN", "Photo", "PhotoCaption_AR", "PhotoCaption_EN", "Description_AR", "Description_EN", "Sort", "Show"}
            Assert.Contains("<tr id=""r_" & field & """", html)
        Next
        ' The blank form starts with Sort 1 and Show's value 1 checked.
        Assert.Contains("name=""x_Sort"" id=""x_Sort"" size=""30"" value=""1""", html)
        Assert.Contains("value=""1"" checked=""checked""", html)
        Dim options As New List(Of String)
        ' Collects the trimmed text of every option on the page, in page order. The assertions
        ' below need the application list to be the only select with options.
        For Each m As Match In Regex.Matches(html, "<option value=""[^""]*""[^>]*>\s*([^<]*?)\s*</option>")
            options.Add(m.Groups(1).Value)
        Next
        Dim names As New List(Of String)
        SyncLock Db
            Using dr As SqlDataReader = New SqlCommand("SELECT [ApplicationName] FROM [dbo].[Application] ORDER BY [ApplicationName]", Db).ExecuteReader()
                Do While dr.Read()
                    names.Add(dr.GetString(0))
                Loop
            End Using
        End SyncLock
        Assert.Equal("Please select", options(0))
        ' After the placeholder, the options must equal every application name in the database, in
        ' name order.
        Assert.Equal(names, options.Skip(1).ToList())
        Assert.Contains(name, options)
        Assert.Contains("id=""btnAction"" value=""Add""", html)
        ' Without a source row there is no photo to keep or remove, so the a_Photo choice is
        ' absent.
        Assert.DoesNotContain("type=""radio"" name=""a_Photo""", html)
    End Sub

    <Fact>
    Public Sub Copy_FillsTheFormFromTheRowWithItsPhoto()
        Dim id As Integer = NewDetail(NewApplication(), "copied " & Unique(), "source.gif")
        ' DetailsID names the row to copy, and the form comes filled from it.
        Dim html As String = Body(GetPage(OpenBrowser(NewUser(-1)), "?DetailsID=" & id))
        Assert.Contains("value=""English""", html)
        Assert.Contains("name=""x_Sort"" id=""x_Sort"" size=""30"" value=""7""", html)
        ' The copied photo is linked under /upload/ with Keep (a_Photo 1) preselected, and Show 0
        ' leaves the Show box unchecked.
        Assert.Contains("<a href=""/upload/source.gif"" target=""_blank"">source.gif</a>", html)
        Assert.Contains("name=""a_Photo"" id=""a_Photo"" value=""1"" checked=""checked"">Keep", html)
        Assert.DoesNotContain("name=""x_Show"" id=""x_Show"" value=""1"" checked", html)
    End Sub

    <Fact>
    Public Sub Copy_OfAMissingRowGoesToTheListWithTheMessage()
        Dim browser As HttpClient = OpenBrowser(NewUser(-1))
        ' 999999 is used as a DetailsID that no row has.
        Dim r As HttpResponseMessage = GetPage(browser, "?DetailsID=999999")
        Assert.Equal("/Admin/ApplicationDetailslist.aspx", r.Headers.Location.ToString())
        ' The message is kept for this browser and shown on the next page it opens, here the add
        ' page itself, so the same HttpClient must make both requests.
        Assert.Contains("<p class=""ewErrorMessage"">No records found</p>", Body(GetPage(browser, "")))
        ' A non-numeric DetailsID is sent to the list in the same way.
        Assert.Equal("/Admin/ApplicationDetailslist.aspx", GetPage(browser, "?DetailsID=abc").Headers.Location.ToString())
    End Sub

    <Fact>
    Public Sub FixedParent_ShowsTheApplicationByNameAlsoAfterAFailedPost()
        Dim app As Integer = NewApplication()
        Dim name As String = CStr(Sql("SELECT [ApplicationName] FROM [dbo].[Application] WHERE [ApplicationID] = @p0", app))
        Dim browser As HttpClient = OpenBrowser(NewUser(-1))
        ' The expected markup is exact: the name in a div, then a CRLF, then the hidden input
        ' carrying the ID, all in place of the select.
        Dim fixedField As String = "<div>" & name & "</div>" & vbCrLf & "<input type=""hidden"" id=""x_ApplicationID"" name=""x_ApplicationID"" value=""" & app & """>"
        Dim html As String = Body(GetPage(browser, "?showmaster=Application&ApplicationID=" & app))
        Assert.Contains(fixedField, html)
        Assert.DoesNotContain("<select id=""x_ApplicationID""", html)
        ' An empty Arabic title makes the post fail, and the form shown again must still hold the
        ' fixed application.
        html = Body(Post(browser, {"x_ApplicationID", CStr(app), "x_Tittle_AR", "", "x_TabName_AR", "t", "x_Sort", "1"}))
        Assert.Contains(fixedField, html)
    End Sub

    <Fact>
    Public Sub Add_WritesTheRowAndThePhotoAndReturnsToTheList()
        Dim user As Integer = NewUser(-1)
        Dim browser As HttpClient = OpenBrowser(user)
        Dim app As Integer = NewApplication()
        ' The Arabic title and tab name check that Unicode survives both the form and the
        ' database.
        Dim title As String = "عنوان " & Unique()
        Dim photo As String = Unique() & ".png"
        ' The 5000-character description is longer than 4000, the largest non-max nvarchar length.
        ' a_Photo 3 together with a file uploads that file.
        Dim r As HttpResponseMessage = Post(browser, {"x_ApplicationID", CStr(app), "x_Tittle_AR", title, "x_Tittle_EN", "Title", "x_TabName_AR", "تبويب", "x_TabName_EN", "Tab",
            "x_PhotoCaption_AR", "ca", "x_PhotoCaption_EN", "ce", "x_Description_AR", "da", "x_Description_EN", New String("d"c, 5000), "x_Sort", "12", "x_Show", "1", "a_Photo", "3"}, photo, {1, 2, 3})
        Assert.Equal("/Admin/ApplicationDetailslist.aspx", r.Headers.Location.ToString())
        Dim cmd As New SqlCommand("SELECT * FROM [dbo].[ApplicationDetails] WHERE [Tittle_AR] = @p0", Db)
        cmd.Parameters.AddWithValue("@p0", title)
        Using dr As SqlDataReader = cmd.ExecuteReader()
            Assert.True(dr.Read())
            ' UserID_Add must be the signed-in user. Date_Add is checked on the next line, where
            ' it must fall within the last minute.
            Assert.Equal(New Object() {app, "Title", "تبويب", "Tab", photo, "ca", "ce", "da", New String("d"c, 5000), 12, True, user},
                         {dr("ApplicationID"), dr("Tittle_EN"), dr("TabName_AR"), dr("TabName_EN"), dr("Photo"), dr("PhotoCaption_AR"), dr("PhotoCaption_EN"), dr("Description_AR"), dr("Description_EN"), dr("Sort"), dr("Show"), dr("UserID_Add")})
            Assert.InRange(CDate(dr("Date_Add")), DateTime.Now.AddMinutes(-1), DateTime.Now.AddSeconds(1))
            ' Exactly one row has the title.
            Assert.False(dr.Read())
        End Using
        ' The upload is stored under src/upload with its own name and bytes.
        Assert.Equal(New Byte() {1, 2, 3}, File.ReadAllBytes(Path.Combine(Root, "src", "upload", photo)))
        ' The success message appears on the next page this browser opens.
        Assert.Contains("<p class=""ewSuccessMessage"">Add succeeded</p>", Body(GetPage(browser, "")))
        ' The Show list's "0" (No) option stores the row hidden
        Post(browser, {"x_ApplicationID", CStr(app), "x_Tittle_AR", title & "0", "x_TabName_AR", "t", "x_Sort", "1", "x_Show", "0", "a_Photo", "3"})
        Assert.False(CBool(Sql("SELECT [Show] FROM [dbo].[ApplicationDetails] WHERE [Tittle_AR] = @p0", title & "0")))
    End Sub

    <Fact>
    Public Sub Add_GivesASecondPhotoOfTheSameNameANewNameAndACopyKeepsItsPhoto()
        Dim browser As HttpClient = OpenBrowser(NewUser(-1))
        Dim app As Integer = NewApplication()
        Dim name As String = Unique()
        For Each title As String In {name & "a", name & "b"}
            ' Both rows upload a file of the same name, and the second is saved as name(1).gif.
            Post(browser, {"x_ApplicationID", CStr(app), "x_Tittle_AR", title, "x_TabName_AR", "t", "x_Sort", "1", "a_Photo", "3"}, name & ".gif", {7})
        Next
        Assert.Equal(name & ".gif", Sql("SELECT [Photo] FROM [dbo].[ApplicationDetails] WHERE [Tittle_AR] = @p0", name & "a"))
        Assert.Equal(name & "(1).gif", Sql("SELECT [Photo] FROM [dbo].[ApplicationDetails] WHERE [Tittle_AR] = @p0", name & "b"))
        Assert.True(File.Exists(Path.Combine(Root, "src", "upload", name & "(1).gif")))
        Dim source As Integer = CInt(Sql("SELECT [DetailsID] FROM [dbo].[ApplicationDetails] WHERE [Tittle_AR] = @p0", name & "a"))
        ' A GET of the source row has to come right before each copy post, because the post itself
        ' names no source. With a_Photo 1, the copy then keeps the source's photo name without a
        ' new upload.
        GetPage(browser, "?DetailsID=" & source)
        Post(browser, {"x_ApplicationID", CStr(app), "x_Tittle_AR", name & "c", "x_TabName_AR", "t", "x_Sort", "1", "a_Photo", "1"})
        Assert.Equal(name & ".gif", Sql("SELECT [Photo] FROM [dbo].[ApplicationDetails] WHERE [Tittle_AR] = @p0", name & "c"))
        Assert.True(File.Exists(Path.Combine(Root, "src", "upload", name & ".gif")))
        ' A copy that replaces or removes the photo leaves the source row's file in place
        GetPage(browser, "?DetailsID=" & source)
        Post(browser, {"x_ApplicationID", CStr(app), "x_Tittle_AR", name & "d", "x_TabName_AR", "t", "x_Sort", "1", "a_Photo", "3"}, name & "d.gif", {8})
        GetPage(browser, "?DetailsID=" & source)
        Post(browser, {"x_ApplicationID", CStr(app), "x_Tittle_AR", name & "e", "x_TabName_AR", "t", "x_Sort", "1", "a_Photo", "2"})
        ' The copy with a_Photo 3 and a new file stores the new name. The one with a_Photo 2 and
        ' no file stores null.
        Assert.Equal(name & "d.gif", Sql("SELECT [Photo] FROM [dbo].[ApplicationDetails] WHERE [Tittle_AR] = @p0", name & "d"))
        Assert.Equal(DBNull.Value, Sql("SELECT [Photo] FROM [dbo].[ApplicationDetails] WHERE [Tittle_AR] = @p0", name & "e"))
        Assert.True(File.Exists(Path.Combine(Root, "src", "upload", name & ".gif")))
    End Sub

    <Fact>
    Public Sub RejectedAdd_WritesNoRowAndShowsThePostedValuesAndEveryMessage()
        Dim browser As HttpClient = OpenBrowser(NewUser(-1))
        Dim title As String = "rejected " & Unique()
        ' Every check fails at once: an .exe upload, no application, no Arabic title, no Arabic
        ' tab name and a Sort of 1.5. All the messages come in one block, with the file type
        ' first.
        Dim html As String = Body(Post(browser, {"x_ApplicationID", "", "x_Tittle_AR", "", "x_Tittle_EN", title, "x_TabName_AR", "", "x_Sort", "1.5", "a_Photo", "3"}, "x.exe", {0}))
        Assert.Contains("<p class=""ewErrorMessage"">File type is not allowed.<br />Please enter required field - Application<br />Please enter required field - Title (Arabic)<br />" &
                        "Please enter required field - Tab Name (Arabic)<br />Incorrect integer</p>", html)
        Assert.Contains("value=""" & title & """", html)
        ' The posted values are shown again, including the Sort that failed.
        Assert.Contains("name=""x_Sort"" id=""x_Sort"" size=""30"" value=""1.5""", html)
        Assert.Equal(0, CInt(Sql("SELECT COUNT(*) FROM [dbo].[ApplicationDetails] WHERE [Tittle_EN] = @p0", title)))
        ' New Byte(2000000) {} has 2000001 bytes, because VB takes the upper bound, which puts it
        ' one over the 2000000-byte limit. The empty Sort gives the required-field message instead
        ' of Incorrect integer.
        html = Body(Post(browser, {"x_ApplicationID", CStr(NewApplication()), "x_Tittle_AR", title, "x_TabName_AR", "t", "x_Sort", "", "a_Photo", "3"}, "big.jpg", New Byte(2000000) {}))
        Assert.Contains("<p class=""ewErrorMessage"">Max. file size (2000000 bytes) exceeded.<br />Please enter required field - Sort</p>", html)
        ' Neither post wrote a row.
        Assert.Equal(0, RowCount(title))
    End Sub

    ' The page's client-side checks, in headless Chromium: the page as served, with alert recorded
    <Fact>
    Public Sub ClientSideChecks_StopThePostWithTheMessage()
        Dim html As String = Body(GetPage(OpenBrowser(NewUser(-1)), ""))
        ' Each onsubmit call runs the form's checks, and alert is replaced so that the messages
        ' are recorded rather than shown.
        Dim script As String = "<script>var said = [], results = [];" &
            "window.alert = function(m) { said.push(m); };" &
            "var f = document.getElementById('fApplicationDetailsadd');" &
            "results.push(f.onsubmit());" &
            "f.x_ApplicationID.selectedIndex = 1; f.x_Tittle_AR.value = 't'; f.x_TabName_AR.value = 't'; f.x_Sort.value = 'x';" &
            "results.push(f.onsubmit());" &
            "f.x_Sort.value = '';" &
            "results.push(f.onsubmit());" &
            "f.x_Sort.value = '3';" &
            "results.push(f.onsubmit());" &
            "document.body.setAttribute('data-result', JSON.stringify([results, said]));</script>"
        ' The base tag makes the page's relative script and style links resolve against the served
        ' site, even though the file is opened from disk. The script goes just before </body> so
        ' it runs after the form and its checks have loaded.
        html = html.Replace("<head>", "<head><base href=""" & PageUrl & """>").Replace("</body>", script & "</body>")
        Dim file As String = Path.Combine(Path.GetTempPath(), Unique() & ".html")
        ' The local named file hides File, hence IO.File here.
        IO.File.WriteAllText(file, html)
        ' A fresh profile folder for each run keeps Chromium from reusing any earlier state.
        Dim profile As String = Path.Combine(Path.GetTempPath(), Unique())
        ' --dump-dom prints the DOM after load, including the data-result attribute the script
        ' set.
        Dim start As New ProcessStartInfo("chromium", "--headless --no-sandbox --disable-gpu --no-first-run --disable-background-networking --disable-component-update --disable-sync --user-data-dir=" & profile & " --dump-dom file://" & file) With {.RedirectStandardOutput = True, .RedirectStandardError = True, .UseShellExecute = False}
        Dim chromium As Process = Process.Start(start)
        ' Standard error is drained in the background so Chromium cannot stall on a full error
        ' pipe while standard output is read to its end.
        chromium.BeginErrorReadLine()
        ' ReadToEnd returns once Chromium closes its output.
        Dim dom As String = chromium.StandardOutput.ReadToEnd()
        ' The first submit fails on the empty application, the second on Sort x, the third on the
        ' empty Sort, and the fourth passes. One message per failed submit shows that the checks
        ' stop at the first failure. In the dumped DOM the JSON's quotes appear as &quot;.
        Assert.Contains("data-result=""[[false,false,false,true],[&quot;Please enter required field - Application&quot;,&quot;Incorrect integer&quot;,&quot;Please enter required field - Sort&quot;]]""", dom)
    End Sub

End Class
