Partial Public Class AspNetMaker9_Travel_System_Centralized

    '
    ' The SQL Server connection (connection string "Travel_System_Centralized" in web.config). A
    ' temporary reader runs on a connection of its own, one at a time.
    '
    Public Class cConnection
        Implements IDisposable

        Public Conn As SqlConnection

        Private m_TempConn As SqlConnection

        Private m_TempReader As SqlDataReader

        Public Sub New()
            Conn = New SqlConnection(Configuration.ConfigurationManager.ConnectionStrings(EW_PROJECT_NAME).ConnectionString)
            Conn.Open()
        End Sub

        ' Open a temporary reader, closing the last one
        Public Function GetTempDataReader(ByVal sql As String) As SqlDataReader
            CloseTempDataReader()
            If m_TempConn Is Nothing Then
                m_TempConn = New SqlConnection(Conn.ConnectionString)
                m_TempConn.Open()
            End If
            m_TempReader = New SqlCommand(sql, m_TempConn).ExecuteReader()
            Return m_TempReader
        End Function

        Public Sub CloseTempDataReader()
            If m_TempReader IsNot Nothing Then m_TempReader.Close()
            m_TempReader = Nothing
        End Sub

        ' The reader's current row by column name
        Public Function GetRow(ByVal dr As SqlDataReader) As OrderedDictionary
            If dr Is Nothing Then Return Nothing
            Dim row As New OrderedDictionary
            For i As Integer = 0 To dr.FieldCount - 1
                row(dr.GetName(i)) = dr(i)
            Next
            Return row
        End Function

        ' All rows of a query, each by column name in column order
        Public Function GetRows(ByVal sql As String) As ArrayList
            Dim rows As New ArrayList
            Using dr As SqlDataReader = New SqlCommand(sql, Conn).ExecuteReader()
                Do While dr.Read()
                    rows.Add(GetRow(dr))
                Loop
            End Using
            Return rows
        End Function

        ' Identity of the last row inserted on this connection
        Public Function GetLastInsertId() As Object
            Return New SqlCommand("SELECT @@IDENTITY", Conn).ExecuteScalar()
        End Function

        Public Sub Dispose() Implements IDisposable.Dispose
            CloseTempDataReader()
            If m_TempConn IsNot Nothing Then m_TempConn.Close()
            m_TempConn = Nothing
            Conn.Close()
        End Sub
    End Class

End Class
