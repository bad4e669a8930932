Imports System.Xml

Public Class HelpInfo
    Public Shared Sub CreateHelp()
        Dim doc As New XmlDocument()
        Dim newDeclaration As XmlDeclaration = doc.CreateXmlDeclaration("1.0", Nothing, Nothing)

        ' Append the XML Declaration
        doc.AppendChild(newDeclaration)

        ' Append the root node
        Dim root As XmlElement = doc.CreateElement("DD4")
        doc.AppendChild(root)

        ' Append various info nodes
        Dim HistoryNode As XmlNode = doc.CreateElement("History")
        root.AppendChild(HistoryNode)

        Dim ConfigNode As XmlNode = doc.CreateElement("Configuration")
        root.AppendChild(ConfigNode)

        Dim RestoreNode As XmlNode = doc.CreateElement("Restore")
        root.AppendChild(RestoreNode)

        '' Add child elements
        '' Create the XmlNode
        Dim node As XmlNode = doc.CreateElement("Panel")
        Dim att As XmlAttribute = doc.CreateAttribute("_1")
        att.Value = "2222222"
        node.Attributes.Append(att)
        HistoryNode.AppendChild(node)

        ' The relative name resolves against the process's current directory, and Save replaces
        ' any file already there.
        doc.Save("OutDocument.xml")
    End Sub


End Class
