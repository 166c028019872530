''' <summary>
''' The texts of one language, read from a translation file of text elements, each with its key:
''' &lt;text key="msg_headline"&gt;eAssistant&lt;/text&gt;.
''' </summary>
Friend Class ClLanguage
    Private texts As New Dictionary(Of String, String)

    Public Sub New(ByVal filename As String)
        Dim document As New XmlDocument()
        document.Load(filename)
        For Each node As XmlNode In document.GetElementsByTagName("text")
            texts(getAttrValue(node, "key")) = node.InnerText
        Next
    End Sub

    Public Function getText(ByVal key As String) As String
        getText = texts(key)
    End Function
End Class
