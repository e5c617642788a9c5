Partial Public Class AspNetMaker9_Travel_System_Centralized

    '
    ' Base of the page objects
    '
    Public Class AspNetMakerPage

        ''' <summary>
        ''' Nothing in this class assigns these protected fields, so ParentPage and TableName return
        ''' Nothing until a derived page class fills them.
        ''' </summary>
        Protected m_ParentPage As AspNetMaker9_Travel_System_Centralized

        Protected m_Page As AspNetMakerPage

        Protected m_PageID As String

        Protected m_PageObjName As String

        Protected m_PageObjTypeName As String

        Protected m_TableName As String

        Protected m_Table As Object

        ' The ASP.NET page that holds the table objects
        Public ReadOnly Property ParentPage() As AspNetMaker9_Travel_System_Centralized
            Get
                Return m_ParentPage
            End Get
        End Property

        Public ReadOnly Property TableName() As String
            Get
                Return m_TableName
            End Get
        End Property
    End Class

End Class
