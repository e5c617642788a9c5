Partial Public Class AspNetMaker9_Travel_System_Centralized

    '
    ' Table [dbo].[Application], the master of ApplicationDetails
    '
    Public Class cApplication

        Public ApplicationID As New cField("Application", "ApplicationID", TypeCode.Int32, "Application ID")

        Public Sub New(ByVal page As AspNetMakerPage)
        End Sub

        ' Nothing is held open by the table object
        Public Sub Dispose()
        End Sub
    End Class

End Class
