Imports System.Xml      ' Import the xml library
Imports System.IO       ' Import the file system library

Class XmlDirDom

    Public Shared Sub Main(ByVal args() As String)
        Try
            ' Retrieving command line parameters
            Dim path As String = args(0)
            ' Missing arguments throw IndexOutOfRangeException here, which the Catch below reports
            ' together with the usage line.
            Dim filename As String = args(1)

            ' Creating a DirectoryInfo to store details of "path"
            Dim di As New DirectoryInfo(path)

            ' Declaring and memory allocating for a new XmlDocument object
            Dim xmlDoc As New XmlDocument()

            ' Declaring and memory allocating an XmlNode object to append 
            ' in the XmlDocument, with the xml declaration
            Dim xmlNode As XmlNode = xmlDoc.CreateXmlDeclaration("1.0", "", "")
            ' The declaration must be the first node of the document, so it is appended before the
            ' comment and the root element.
            xmlDoc.AppendChild(xmlNode)

            ' Create a comment node to mark the start of the content list
            xmlNode = xmlDoc.CreateComment(" Content of the " & path & " folder ")
            xmlDoc.AppendChild(xmlNode)

            ' Declaring and memory-allocating for an "xmlElement" object
            ' to store the top folder node
            Dim xmlElement As XmlNode = xmlDoc.CreateElement("d", "folders", "urn:example-dirs")

            ' Declaring and allocating memory for an "xmlAttribute" object
            ' that will be used to append node attributes in the xml file
            Dim xmlAttribute As XmlAttribute = xmlDoc.CreateAttribute("path")
            xmlAttribute.Value = path
            ' Setting the element's attribute
            xmlElement.Attributes.SetNamedItem(xmlAttribute)

            xmlAttribute = xmlDoc.CreateAttribute("count")
            xmlAttribute.Value = di.GetDirectories().Length.ToString()
            xmlElement.Attributes.SetNamedItem(xmlAttribute)

            ' Appending a node for each subdirectory of "path"
            For Each di In di.GetDirectories()
                ' di is reused as the loop variable. GetDirectories() is evaluated once before the
                ' loop, so the listing is unaffected, but after the loop di no longer refers to
                ' path.
                xmlNode = xmlDoc.CreateElement("d", "folder", "urn:example-dirs")
                xmlAttribute = xmlDoc.CreateAttribute("name")
                xmlAttribute.Value = di.Name
                xmlNode.Attributes.SetNamedItem(xmlAttribute)

                xmlAttribute = xmlDoc.CreateAttribute("created")
                ' This uses local time and the current culture's format, so the text differs
                ' between machines.
                xmlAttribute.Value = di.CreationTime.ToString()
                xmlNode.Attributes.SetNamedItem(xmlAttribute)

                xmlElement.AppendChild(xmlNode)
                xmlNode.InnerText = "Content of " & di.Name
            Next

            ' Append 'folders' element to the xml file
            xmlDoc.AppendChild(xmlElement)

            ' Saving the file
            xmlDoc.Save(filename)

            ' Write a confirmation message and the filename
            Console.WriteLine("File " & filename & " created.")
        Catch ex As Exception
            Console.WriteLine("Usage: xmldomdirs <path> <filename>")
            Console.WriteLine("Error occurred: " & ex.Message)
        End Try
    End Sub
End Class
