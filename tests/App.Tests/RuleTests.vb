'
' The rules the page's jobs rest on, called directly: the conversions of SetDbValue, the checks of
' ValidateForm and the upload naming.
'
Public Class RuleTests

    ''' <summary>
    ''' Every field built here stores under key "F", so each call below overwrites the same
    ''' dictionary entry and later asserts see only the last write.
    ''' </summary>
    Private Shared Function Field(ByVal type As TypeCode) As AspNetMaker9_Travel_System_Centralized.cField
        Return New AspNetMaker9_Travel_System_Centralized.cField("T", "F", type, "F")
    End Function

    <Fact>
    Public Sub SetDbValue_ConvertsToTheFieldTypeOrPutsTheDefault()
        Dim rs As New OrderedDictionary
        Field(TypeCode.Int32).SetDbValue(rs, "42", DBNull.Value, False)
        Assert.Equal(42, rs("F"))
        Field(TypeCode.Boolean).SetDbValue(rs, False, DBNull.Value, False)
        Assert.Equal(False, rs("F"))
        ' The empty string is stored as the passed default, which is DBNull here, just as Nothing
        ' takes "default" below.
        Field(TypeCode.String).SetDbValue(rs, "", DBNull.Value, False)
        Assert.Equal(DBNull.Value, rs("F"))
        Field(TypeCode.String).SetDbValue(rs, Nothing, "default", False)
        Assert.Equal("default", rs("F"))
        ' The last argument True skips the write, so the "default" from the previous call stays.
        Field(TypeCode.String).SetDbValue(rs, "skipped", DBNull.Value, True)
        Assert.Equal("default", rs("F"))
        ' Text that will not convert raises FormatException rather than falling back to the
        ' default.
        Assert.Throws(Of FormatException)(Sub() Field(TypeCode.Int32).SetDbValue(rs, "x", DBNull.Value, False))
    End Sub

    <Fact>
    Public Sub ValidateFormChecks_IntegerAndFileType()
        ' The empty string passes, and a leading sign is allowed.
        For Each ok As String In {"", "7", "-3", "+12"}
            Assert.True(AspNetMaker9_Travel_System_Centralized.ew_CheckInteger(ok), ok)
        Next
        For Each bad As String In {"1.5", "x", "1 2", "1e3"}
            Assert.False(AspNetMaker9_Travel_System_Centralized.ew_CheckInteger(bad), bad)
        Next
        For Each ok As String In {"", "a.jpg", "B.PNG", "c.d.gif"}
            Assert.True(AspNetMaker9_Travel_System_Centralized.ew_CheckFileType(ok), ok)
        Next
        ' Only the last extension counts, so "a.jpg.aspx" fails, and a name without a dot fails
        ' too.
        For Each bad As String In {"a.exe", "jpg", "a.jpg.aspx"}
            Assert.False(AspNetMaker9_Travel_System_Centralized.ew_CheckFileType(bad), bad)
        Next
    End Sub

    <Fact>
    Public Sub UploadFileNameEx_TakesTheFirstFreeName()
        ' A fresh GUID-named folder keeps files from earlier runs from changing which names are
        ' free.
        Dim folder As String = Directory.CreateDirectory(Path.Combine(Path.GetTempPath(), Guid.NewGuid().ToString("N"))).FullName
        Assert.Equal("p.gif", AspNetMaker9_Travel_System_Centralized.ew_UploadFileNameEx(folder, "p.gif"))
        File.WriteAllText(Path.Combine(folder, "p.gif"), "")
        File.WriteAllText(Path.Combine(folder, "p(1).gif"), "")
        ' With "p.gif" and "p(1).gif" taken, the counter goes to 2 and is inserted before the
        ' extension.
        Assert.Equal("p(2).gif", AspNetMaker9_Travel_System_Centralized.ew_UploadFileNameEx(folder, "p.gif"))
        Assert.Equal("q.gif", AspNetMaker9_Travel_System_Centralized.ew_UploadFileNameEx(folder, "q.gif"))
    End Sub

End Class
