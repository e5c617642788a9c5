Partial Public Class AspNetMaker9_Travel_System_Centralized

    '
    ' Phrases of the site's language file (~/lang/english.xml)
    '
    Public Class cLanguage

        Private m_Doc As New Xml.XmlDocument

        Public Sub New(ByVal page As AspNetMakerPage)
            m_Doc.Load(HttpContext.Current.Server.MapPath("~/lang/english.xml"))
        End Sub

        ' The phrase's text, empty when the file has no such phrase
        Public Function Phrase(ByVal id As String) As String
            For Each node As Xml.XmlElement In m_Doc.DocumentElement.SelectNodes("phrase")
                If node.GetAttribute("id") = id Then Return node.GetAttribute("value")
            Next
            Return ""
        End Function
    End Class

End Class
