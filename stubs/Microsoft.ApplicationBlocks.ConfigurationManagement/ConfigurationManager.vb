' A stand-in for Microsoft.ApplicationBlocks.ConfigurationManagement, with only the member the
' wizard calls: Items(key), read from and written to the program's Settings.config (next to the
' exe) as <add key="..." value="..." /> elements under the root element.
Public NotInheritable Class ConfigurationManager

    Private Sub New()
    End Sub

    Private Shared ReadOnly Property FilePath() As String
        Get
            Return IO.Path.Combine(AppDomain.CurrentDomain.BaseDirectory, "Settings.config")
        End Get
    End Property

    ' Nothing when the file or the key is missing.
    Public Shared Property Items(ByVal key As String) As Object
        Get
            If Not IO.File.Exists(FilePath) Then Return Nothing
            Dim doc As New XmlDocument
            doc.Load(FilePath)
            Dim item As XmlElement = Find(doc, key)
            If item Is Nothing Then Return Nothing
            Return item.GetAttribute("value")
        End Get
        Set(ByVal value As Object)
            Dim doc As New XmlDocument
            If IO.File.Exists(FilePath) Then doc.Load(FilePath) Else doc.LoadXml("<configuration />")
            Dim item As XmlElement = Find(doc, key)
            If item Is Nothing Then
                item = doc.CreateElement("add")
                item.SetAttribute("key", key)
                doc.DocumentElement.AppendChild(item)
            End If
            item.SetAttribute("value", CStr(value))
            doc.Save(FilePath)
        End Set
    End Property

    Private Shared Function Find(ByVal doc As XmlDocument, ByVal key As String) As XmlElement
        For Each item As XmlNode In doc.DocumentElement.ChildNodes
            If item.Name = "add" AndAlso CType(item, XmlElement).GetAttribute("key") = key Then Return CType(item, XmlElement)
        Next
        Return Nothing
    End Function

End Class
