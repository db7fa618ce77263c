' GBXMLNode: build a small document, write it as text and read it back.
Public Class XmlTests
    <Fact>
    Public Sub BuildsWritesAndReadsBack()
        Dim root As New GBXMLNode With {.Name = "Counter"}
        Assert.True(root.AddAttribute(New GBXMLNode With {.Name = "Id", .Value = "7"}))
        ' The value holds <, > and &, so this round trip checks that writing escapes them and
        ' reading restores the text.
        Assert.True(root.AddAttribute(New GBXMLNode With {.Name = "Name", .Value = "Gate <A> & B"}))
        Assert.True(root.AddChild(New GBXMLNode With {.Name = "Location", .Value = "North"}))
        Assert.True(root.AddChild(New GBXMLNode With {.Name = "Entries", .Value = "12"}))
        ' A node without a Name is refused by AddChild.
        Assert.False(root.AddChild(New GBXMLNode))

        Dim read As New GBXMLNode
        Assert.True(read.ConvertFromXMLString(root.ConvertToXMLString()))
        Assert.Equal("Counter", read.Name)
        Assert.Equal("Gate <A> & B", read.GetAttribute("Name").Value)
        Assert.Equal("12", read.GetChildFromName("Entries").Value)
        Assert.Null(read.GetChildFromName("Missing"))
        ' GetFirstChild and GetNextChild walk the children in the order they were added, with the
        ' node keeping the position between calls. After the last child, GetNextChild gives
        ' Nothing.
        Assert.Equal("Location", read.GetFirstChild().Name)
        Assert.Equal("Entries", read.GetNextChild().Name)
        Assert.Null(read.GetNextChild())
        Assert.Equal("Id", read.GetFirstAttribute().Name)
        ' An unclosed element makes ConvertFromXMLString return False.
        Assert.False(read.ConvertFromXMLString("<Counter>"))
    End Sub
End Class
