Partial Public Class AspNetMaker9_Travel_System_Centralized

    '
    ' An upload field's posted file. Action is the posted choice: 1 keep, 2 remove, 3 replace.
    '
    Public Class cUpload

        ''' <summary>
        ''' The grid row number. It is part of the session keys, so each row's file is kept apart.
        ''' </summary>
        Public Index As Integer = -1

        Public TblVar As String

        Public FldVar As String

        Public DbValue As Object = DBNull.Value

        Public Value As Object = DBNull.Value

        Public FileName As String = ""

        Public FileSize As Long = 0

        Public Action As String = ""

        Public Message As String = ""

        Private m_Form As cFormObj

        Public Sub New(ByVal tblVar As String, ByVal fldVar As String)
            Me.TblVar = tblVar
            Me.FldVar = fldVar
        End Sub

        Private ReadOnly Property SessionKey() As String
            Get
                ' With the default index, Photo on ApplicationDetails gives
                ' "Travel_System_Centralized_ApplicationDetails_Photo_-1_".
                Return EW_PROJECT_NAME & "_" & TblVar & "_" & FldVar & "_" & Index & "_"
            End Get
        End Property

        ''' <summary>
        ''' Must be called before UploadFile; otherwise m_Form is Nothing, and the exception is
        ''' caught and reported through Message.
        ''' </summary>
        Public Sub SetForm(ByVal form As cFormObj)
            m_Form = form
        End Sub

        ' Read the posted action and file (x_<field>); False, with Message set, when it can't be read
        Public Function UploadFile() As Boolean
            Try
                ' Names go through cFormObj.GetName, so grid row 2 reads "a2_Photo" and
                ' "x2_Photo".
                Action = Convert.ToString(m_Form.GetValue("a_" & FldVar))
                Dim file As HttpPostedFile = HttpContext.Current.Request.Files(m_Form.GetName("x_" & FldVar))
                ' No file, or an empty one, clears the value, name and size, but the action is
                ' still read.
                If file Is Nothing OrElse file.ContentLength = 0 Then
                    Value = DBNull.Value
                    FileName = ""
                    FileSize = 0
                Else
                    ' The whole file is held in memory as bytes.
                    Dim data As Byte() = New BinaryReader(file.InputStream).ReadBytes(file.ContentLength)
                    Value = data
                    ' Keeps only the file name and drops any client-side path.
                    FileName = Path.GetFileName(file.FileName)
                    FileSize = data.Length
                End If
                Return True
            Catch e As Exception
                Message = HttpUtility.HtmlEncode(e.Message)
                Return False
            End Try
        End Function

        Public Sub SaveToSession()
            ew_Session(SessionKey & "Action") = Action
            ew_Session(SessionKey & "FileName") = FileName
            ew_Session(SessionKey & "FileSize") = FileSize
            ew_Session(SessionKey & "Value") = Value
        End Sub

        Public Sub RestoreFromSession()
            Action = Convert.ToString(ew_Session(SessionKey & "Action"))
            FileName = Convert.ToString(ew_Session(SessionKey & "FileName"))
            FileSize = Convert.ToInt64(ew_Session(SessionKey & "FileSize"))
            ' Missing keys restore as "", 0 and DBNull.
            Value = If(ew_Session(SessionKey & "Value"), DBNull.Value)
        End Sub

        ' The stored file name kept in the session, DBNull when none was kept
        Public Sub RestoreDbFromSession()
            ' SaveToSession never writes this key, so it holds only what other code stored there.
            DbValue = If(ew_Session(SessionKey & "DbValue"), DBNull.Value)
        End Sub

        Public Sub RemoveFromSession()
            For Each name As String In New String() {"Action", "FileName", "FileSize", "Value", "DbValue"}
                HttpContext.Current.Session.Remove(SessionKey & name)
            Next
        End Sub

        ' Write the file into the upload folder
        Public Function SaveToFile(ByVal path As String, ByVal newFileName As String, ByVal overWrite As Boolean) As Boolean
            ' Returns False and writes nothing when no file was read.
            If IsDBNull(Value) Then Return False
            Dim folder As String = ew_UploadPathEx(True, path)
            Directory.CreateDirectory(folder)
            ' The folder already ends with a separator. Without overWrite, CreateNew throws
            ' IOException if the name exists, so callers pick a free name first, for example with
            ' ew_UploadFileNameEx.
            Using fs As New FileStream(folder & newFileName, If(overWrite, FileMode.Create, FileMode.CreateNew))
                fs.Write(CType(Value, Byte()), 0, CType(Value, Byte()).Length)
            End Using
            Return True
        End Function
    End Class

End Class
