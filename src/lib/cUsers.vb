Partial Public Class AspNetMaker9_Travel_System_Centralized

    '
    ' Table [dbo].[Users]
    '
    Public Class cUsers

        Public Sub New(ByVal page As AspNetMakerPage)
        End Sub

        ' Nothing is held open by the table object
        Public Sub Dispose()
        End Sub
    End Class

End Class
