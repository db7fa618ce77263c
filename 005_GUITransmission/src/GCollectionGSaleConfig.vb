''' <summary>
''' Wraps a VB Collection so GSaleConfig items can be added, looked up by 1-based index or string
''' key, enumerated and counted with typed results. Each member forwards to the one private
''' collection, which the Collection property can expose or swap out. Item lookups throw when the
''' key or index is missing, while FindItem and ExistItem catch that and answer Nothing or False.
''' IndexOf adds one to the zero-based IList position to match the collection's 1-based indexing.
''' </summary>
Friend Class GCollectionGSaleConfig
    Implements System.Collections.IEnumerable, System.Collections.ICollection

    Private coll As Microsoft.VisualBasic.Collection = New Microsoft.VisualBasic.Collection

    Public Property Collection() As Microsoft.VisualBasic.Collection
        Get
            Return coll
        End Get
        Set(ByVal value As Microsoft.VisualBasic.Collection)
            ' After this assignment, every other member works on the new collection; the items of
            ' the old one are no longer reachable through this wrapper.
            coll = value
        End Set
    End Property

    Public Sub Add(ByVal Value As GSaleConfig, Optional ByVal Key As String = Nothing, Optional ByVal Before As Object = Nothing, Optional ByVal After As Object = Nothing)
        coll.Add(Value, Key, Before, After)
    End Sub

    Public Sub Remove(ByVal Key As String)
        coll.Remove(Key)
    End Sub

    Public Sub Remove(ByVal Index As Integer)
        coll.Remove(Index)
    End Sub

    Default Public ReadOnly Property Item(ByVal Index As Integer) As GSaleConfig
        Get
            Return CType(coll(Index), GSaleConfig)
        End Get
    End Property

    Default Public ReadOnly Property Item(ByVal Key As String) As GSaleConfig
        Get
            Return CType(coll(Key), GSaleConfig)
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

    Public Function Contains(ByVal value As GSaleConfig) As Boolean
        Return CType(coll, System.Collections.IList).Contains(value)
    End Function

    Public Function IndexOf(ByVal value As GSaleConfig) As Integer
        ' A value that is not found gives -1 from IList, so the result is 0; the first item gives
        ' 1.
        Return CType(coll, System.Collections.IList).IndexOf(value) + 1
    End Function

    Public Function FindItem(ByVal key As String) As GSaleConfig
        Try
            FindItem = CType(coll(key), GSaleConfig)
        Catch ex As Exception
            ' A missing key makes the collection throw, and any such exception is turned into
            ' Nothing.
            FindItem = Nothing
        End Try
    End Function

    Public Function ExistItem(ByVal key As String) As Boolean
        Try
            ' Only whether the lookup succeeds matters; the object itself is discarded.
            Dim obj As Object = coll(key)
            ExistItem = True
        Catch ex As Exception
            ExistItem = False
        End Try
    End Function
End Class
