Imports System.IO
Imports System.Xml
Imports Xunit

Public Class XmlDirDomTests

    ''' <summary>
    ''' Swaps Console.Out for a StringWriter so XmlDirDom.Main's printed text can be returned, and
    ''' restores it in Finally so a throwing Main cannot leave later tests writing into this buffer.
    ''' </summary>
    Private Shared Function Run(ParamArray args() As String) As String
        Dim output As New StringWriter()
        Dim original = Console.Out
        Console.SetOut(output)
        Try
            XmlDirDom.Main(args)
        Finally
            Console.SetOut(original)
        End Try
        Return output.ToString()
    End Function

    <Fact>
    Public Sub WritesListingOfSubfolders()
        Dim folder = Directory.CreateTempSubdirectory().FullName
        Directory.CreateDirectory(Path.Combine(folder, "alpha"))
        Directory.CreateDirectory(Path.Combine(folder, "beta"))
        Dim filename = Path.Combine(folder, "out.xml")

        Assert.Equal("File " & filename & " created." & Environment.NewLine, Run(folder, filename))

        Dim doc As New XmlDocument()
        doc.Load(filename)
        ' The document must hold exactly this order: the XML declaration, then a comment naming
        ' the folder, then the root element.
        Assert.IsType(Of XmlDeclaration)(doc.ChildNodes(0))
        Assert.Equal(" Content of the " & folder & " folder ", doc.ChildNodes(1).Value)
        Dim root = doc.DocumentElement
        Assert.Same(root, doc.ChildNodes(2))
        Assert.Equal("folders", root.LocalName)
        Assert.Equal("urn:example-dirs", root.NamespaceURI)
        Assert.Equal(folder, root.GetAttribute("path"))
        Assert.Equal("2", root.GetAttribute("count"))
        Dim names As New List(Of String)
        For Each child As XmlElement In root.ChildNodes
            Assert.Equal("folder", child.LocalName)
            Assert.Equal("urn:example-dirs", child.NamespaceURI)
            Assert.NotEmpty(child.GetAttribute("created"))
            ' Each folder element's text is derived from its own name attribute, e.g. "alpha"
            ' gives "Content of alpha".
            Assert.Equal("Content of " & child.GetAttribute("name"), child.InnerText)
            names.Add(child.GetAttribute("name"))
        Next
        ' Sorting makes the check independent of the order the subfolders were listed in.
        names.Sort()
        Assert.Equal({"alpha", "beta"}, names)
    End Sub

    <Fact>
    Public Sub BadInputPrintsUsage()
        Const usage = "Usage: xmldomdirs <path> <filename>"
        ' A single argument is too few, so only the usage text is expected.
        Assert.StartsWith(usage, Run("only-one"))

        Dim filename = Path.Combine(Path.GetTempPath(), Path.GetRandomFileName())
        ' The source path is a random, never-created folder, so Main must report an error and
        ' print usage without creating the output file.
        Dim output = Run(Path.Combine(Path.GetTempPath(), Path.GetRandomFileName()), filename)
        Assert.StartsWith(usage, output)
        Assert.Contains("Error occurred: ", output)
        Assert.False(File.Exists(filename))
    End Sub
End Class
