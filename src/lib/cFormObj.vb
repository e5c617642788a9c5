Partial Public Class AspNetMaker9_Travel_System_Centralized

    '
    ' Posted form values. With Index above 0 (a row of a grid), the row number follows the
    ' name's first letter: x1_Name.
    '
    Public Class cFormObj

        Public Index As Integer = -1

        Public Function GetName(ByVal name As String) As String
            If Index > 0 Then Return name.Substring(0, 1) & Index & name.Substring(1)
            Return name
        End Function

        Public Function GetValue(ByVal name As String) As String
            Return HttpContext.Current.Request.Form(GetName(name))
        End Function

        Public Function HasValue(ByVal name As String) As Boolean
            Return GetValue(name) IsNot Nothing
        End Function
    End Class

End Class
