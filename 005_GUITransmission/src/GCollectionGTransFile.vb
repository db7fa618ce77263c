''' <summary>
''' Gives typed access to GTransFile items held in a VB Collection, with add, remove, key or 1-based
''' index lookup, enumeration and counting. All members delegate to a single private collection that
''' the Collection property can return or replace. The Item properties throw on a missing key or
''' index, while FindItem returns Nothing and ExistItem returns False in that case. IndexOf turns
''' the zero-based IList result into the collection's 1-based numbering.
''' </summary>
Friend Class GCollectionGTransFile
    Implements System.Collections.IEnumerable, System.Collections.ICollection

    Private coll As Microsoft.VisualBasic.Collection = New Microsoft.VisualBasic.Collection

    Public Property Collection() As Microsoft.VisualBasic.Collection
        Get
            Return coll
        End Get
        Set(ByVal value As Microsoft.VisualBasic.Collection)
            ' Once replaced, all later adds, removals and lookups go to the new collection instead
            ' of the old one.
            coll = value
        End Set
    End Property

    Public Sub Add(ByVal Value As GTransFile, Optional ByVal Key As String = Nothing, Optional ByVal Before As Object = Nothing, Optional ByVal After As Object = Nothing)
        coll.Add(Value, Key, Before, After)
    End Sub

    Public Sub Remove(ByVal Key As String)
        coll.Remove(Key)
    End Sub

    Public Sub Remove(ByVal Index As Integer)
        coll.Remove(Index)
    End Sub

    Default Public ReadOnly Property Item(ByVal Index As Integer) As GTransFile
        Get
            Return CType(coll(Index), GTransFile)
        End Get
    End Property

    Default Public ReadOnly Property Item(ByVal Key As String) As GTransFile
        Get
            Return CType(coll(Key), GTransFile)
        End Get
    End Property

    Public Function GetEnumerator() As System.Collections.IEnumerator Implements System.Collections.IEnumerable.GetEnumerator
        Return coll.GetEnumerator()
    End Function

    Public Sub CopyTo(ByVal array As System.Array, ByVal index As Integer) Implements System.Collections.ICollection.CopyTo
        CType(coll, System.Collections.ICollection).CopyTo(array, index)
    End Sub

    Public ReadOnly Property Count() As Integer Implements System.Collections.ICollection.Count
        Get
            Return coll.Count
        End Get
    End Property

    Public ReadOnly Property IsSynchronized() As Boolean Implements System.Collections.ICollection.IsSynchronized
        Get
            Return CType(coll, System.Collections.ICollection).IsSynchronized
        End Get
    End Property

    Public ReadOnly Property SyncRoot() As Object Implements System.Collections.ICollection.SyncRoot
        Get
            Return CType(coll, System.Collections.ICollection).SyncRoot
        End Get
    End Property

    Public Function Contains(ByVal value As GTransFile) As Boolean
        Return CType(coll, System.Collections.IList).Contains(value)
    End Function

    Public Function IndexOf(ByVal value As GTransFile) As Integer
        ' An absent value yields IList's -1 plus one, so 0 means not found and 1 is the first
        ' item.
        Return CType(coll, System.Collections.IList).IndexOf(value) + 1
    End Function

    Public Function FindItem(ByVal key As String) As GTransFile
        Try
            FindItem = CType(coll(key), GTransFile)
        Catch ex As Exception
            ' Any failed lookup, such as an unknown key, is caught here and yields Nothing.
            FindItem = Nothing
        End Try
    End Function

    Public Function ExistItem(ByVal key As String) As Boolean
        Try
            ' The value is read only to test that the key resolves; reading it throws when the key
            ' is absent.
            Dim obj As Object = coll(key)
            ExistItem = True
        Catch ex As Exception
            ExistItem = False
        End Try
    End Function
End Class
