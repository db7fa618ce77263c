' GGenericCollection: the keyed, 1-based collection that the parts' typed collections inherit.
Public Class CollectionTests
    <Fact>
    Public Sub KeyedAddFindAndRemove()
        Dim list As New GGenericCollection(Of String)
        ' The second argument is the key. The third Add has no key and can only be reached by
        ' index.
        list.Add("Dupont", "ClientNameToEdit")
        list.Add("Jean", "ClientSurnameToEdit")
        list.Add("no key")
        Assert.Equal(3, list.Count)
        ' Keys match case-insensitively.
        Assert.True(list.ExistItem("clientnametoedit"))
        Assert.Equal("Jean", list.FindItem("ClientSurnameToEdit"))
        Assert.Null(list.FindItem("Missing"))
        ' Indexes start at 1, in insertion order.
        Assert.Equal("Dupont", list.Item(1))
        Assert.Throws(Of ArgumentException)(Sub() list.Add("again", "ClientNameToEdit"))

        list.Remove("ClientNameToEdit")
        Assert.False(list.ExistItem("ClientNameToEdit"))
        ' Removal shifts the later items down, so Jean becomes item 1 and "no key" item 2, which
        ' Remove(2) then deletes.
        Assert.Equal("Jean", list.Item(1))
        list.Remove(2)
        Assert.Equal(1, list.Count)
        Assert.Equal({"Jean"}, list.ToArray())
    End Sub
End Class
