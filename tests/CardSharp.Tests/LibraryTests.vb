Public Class LibraryTests

    <Fact>
    Public Sub GenLibFindsLateTagsAndFilesOfTheCurrentFolder()
        ' A tag past the 32,767th character, as in a large reply.
        Assert.Equal("found", ClassLibrary.GenLib.GetTagText(New String("x"c, 40000) & "<Key>found</Key>", "Key"))
        ' A pattern without a folder gives the names of the current folder's files.
        Dim folder As String = IO.Path.Combine(IO.Path.GetTempPath, IO.Path.GetRandomFileName)
        IO.Directory.CreateDirectory(folder)
        IO.File.WriteAllText(IO.Path.Combine(folder, "a.txt"), "")
        Dim current As String = Environment.CurrentDirectory
        Environment.CurrentDirectory = folder
        Try
            Assert.Equal("a.txt", ClassLibrary.GenLib.GetFileList("*.txt"))
        Finally
            Environment.CurrentDirectory = current
        End Try
    End Sub

    <Fact>
    Public Sub XmlPathsPassOverTextAndComments()
        Dim doc As New Xml.XmlDocument
        doc.LoadXml("<Root><!-- note --><Item/><Item>text<Name/></Item></Root>")
        Assert.Equal("Item/Name", ClassLibrary.XMLFunctions.GetPathToNode("Name", doc.DocumentElement))
        Assert.Equal("Item[2]/Name[1]", ClassLibrary.XMLFunctions.GetPathOfNode(doc.SelectSingleNode("//Name"), doc.DocumentElement))
        ' A missing base element reads as "", as it does for GetNodeText.
        Assert.Equal("", ClassLibrary.XMLFunctions.GetNodeValue(Nothing, "Item/@id"))
    End Sub
End Class
