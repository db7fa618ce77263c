''' <summary>
''' A collection as Visual Basic 6 had it: items numbered from 1, each with an optional key
''' (not case sensitive, unique); Item and Remove take a number or a key. The parts' typed
''' collections inherit it.
''' </summary>
Public Class GGenericCollection(Of T)
    Implements IEnumerable(Of T)

    Private ReadOnly mvarItems As New List(Of T)
    Private ReadOnly mvarKeys As New List(Of String)
    Private ReadOnly mvarIndex As New Dictionary(Of String, T)(StringComparer.OrdinalIgnoreCase)

    Public Sub New()
    End Sub

    ''' <summary>Adds Item under Key (none when Nothing or ""). Before/After: number or key of the item to insert next to.</summary>
    Public Sub Add(ByVal Item As T, Optional ByVal Key As Object = Nothing, Optional ByVal Before As Object = Nothing, Optional ByVal After As Object = Nothing)
        Dim k As String = If(Key Is Nothing OrElse IsDBNull(Key), Nothing, CStr(Key))
        If k = "" Then k = Nothing
        If k IsNot Nothing Then
            If mvarIndex.ContainsKey(k) Then Throw New ArgumentException("This key is already associated with an element of this collection", "Key")
            mvarIndex.Add(k, Item)
        End If
        Dim position As Integer = mvarItems.Count
        If Before IsNot Nothing Then
            position = ListPosition(Before)
        ElseIf After IsNot Nothing Then
            position = ListPosition(After) + 1
        End If
        mvarItems.Insert(position, Item)
        mvarKeys.Insert(position, k)
    End Sub

    Public ReadOnly Property Count() As Integer
        Get
            Return mvarItems.Count
        End Get
    End Property

    ''' <summary>The item at a 1-based position (a number) or under a key (a string).</summary>
    Default Public ReadOnly Property Item(ByVal Index As Object) As T
        Get
            Return mvarItems(ListPosition(Index))
        End Get
    End Property

    Public Function ExistItem(ByVal Key As String) As Boolean
        Return Key IsNot Nothing AndAlso mvarIndex.ContainsKey(Key)
    End Function

    ''' <summary>The item under Key, Nothing when there is none.</summary>
    Public Function FindItem(ByVal Key As String) As T
        Dim found As T = Nothing
        If Key IsNot Nothing Then mvarIndex.TryGetValue(Key, found)
        Return found
    End Function

    Public Sub Remove(ByVal Index As Object)
        Dim i As Integer = ListPosition(Index)
        If mvarKeys(i) IsNot Nothing Then mvarIndex.Remove(mvarKeys(i))
        mvarItems.RemoveAt(i)
        mvarKeys.RemoveAt(i)
    End Sub

    ''' <summary>The 1-based number of Item, 0 when the collection doesn't hold it.</summary>
    Public Function IndexOf(ByVal Item As T) As Integer
        Return mvarItems.IndexOf(Item) + 1
    End Function

    ''' <summary>0-based list position of a 1-based number or a key.</summary>
    Private Function ListPosition(ByVal Index As Object) As Integer
        If TypeOf Index Is String Then
            Dim k As String = CStr(Index)
            For i As Integer = 0 To mvarKeys.Count - 1
                If String.Equals(mvarKeys(i), k, StringComparison.OrdinalIgnoreCase) Then Return i
            Next
            Throw New ArgumentException("No item has the key " & k, "Index")
        End If
        Dim n As Integer = CInt(Index)
        If n < 1 OrElse n > mvarItems.Count Then Throw New ArgumentOutOfRangeException("Index")
        Return n - 1
    End Function

    Public Function GetEnumerator() As IEnumerator(Of T) Implements IEnumerable(Of T).GetEnumerator
        Return mvarItems.GetEnumerator()
    End Function

    Private Function GetEnumeratorObject() As IEnumerator Implements IEnumerable.GetEnumerator
        Return mvarItems.GetEnumerator()
    End Function
End Class

Public Class GCollectionString
    Inherits GGenericCollection(Of String)
End Class

Public Class GCollectionGBString
    Inherits GGenericCollection(Of GBString)
End Class

Public Class GCollectionGBDate
    Inherits GGenericCollection(Of GBDate)
End Class

Public Class GCollectionInteger
    Inherits GGenericCollection(Of Integer)
End Class

Public Class GCollectionBoolean
    Inherits GGenericCollection(Of Boolean)
End Class

''' <summary>Coded objects (GCodeAndCompany, or any object with Code and CompanyCode).</summary>
Public Class GCollectionGCodeAndCompany
    Inherits GGenericCollection(Of Object)

    ''' <summary>
    ''' " AND ((CodeField='c1' AND CompanyField='k1') OR ...)" for the items, or " AND NOT (...)"
    ''' when Negate. With no item nothing matches (" AND 1=0"), or, negated, nothing is limited ("").
    ''' </summary>
    Public Function MakeSQLLimitEgal(ByVal CodeField As String, ByVal CompanyCodeField As String, ByVal Negate As Boolean) As String
        Dim terms As New List(Of String)
        For Each o As Object In Me
            Dim code As String, company As String
            If TypeOf o Is GCodeAndCompany Then
                code = DirectCast(o, GCodeAndCompany).Code
                company = DirectCast(o, GCodeAndCompany).CompanyCode
            Else
                code = CStr(o.Code.Value)
                company = CStr(o.CompanyCode.Value)
            End If
            terms.Add("(" & CodeField & GBString.VBtoSQLEgal(code) & " AND " & CompanyCodeField & GBString.VBtoSQLEgal(company) & ")")
        Next
        If terms.Count = 0 Then Return If(Negate, "", " AND 1=0")
        Return If(Negate, " AND NOT (", " AND (") & String.Join(" OR ", terms) & ")"
    End Function
End Class

''' <summary>The key of a coded object: its code and its company code.</summary>
Public Class GCodeAndCompany
    Public Property Code As String = ""
    Public Property CompanyCode As String = ""

    Public Sub New()
    End Sub

    Public Sub New(ByVal Code As Object, ByVal CompanyCode As Object)
        Me.Code = CStr(Code)
        Me.CompanyCode = CStr(CompanyCode)
    End Sub

    Public Overrides Function ToString() As String
        Return CompanyCode & " " & Code
    End Function
End Class

''' <summary>The key of a product: company code, ticket code and usage (unit).</summary>
Public Class GTicketCodeUsage
    Public ReadOnly Property CompanyCode As String
    Public ReadOnly Property Code As String
    Public ReadOnly Property Usage As Short

    Public Sub New(ByVal CompanyCode As Object, ByVal Code As Object, Optional ByVal Usage As Short = 0)
        Me.CompanyCode = CStr(CompanyCode)
        Me.Code = CStr(Code)
        Me.Usage = Usage
    End Sub
End Class

''' <summary>One line of a choice list: a code, its company (Suffix) and the label shown.</summary>
Public Class GItem
    Private mvarText As String

    Public Property Code As String = ""
    Public Property Suffix As String = ""
    Public Property Label As String = ""

    Public Sub New()
    End Sub

    Public Sub New(ByVal Code As String, ByVal Suffix As Object, ByVal Label As String)
        Me.Code = Code
        Me.Suffix = CStr(Suffix)
        Me.Label = Label
        mvarText = Label
    End Sub

    ''' <summary>The label without the code column in front of it.</summary>
    Public ReadOnly Property GetLabelWithoutCode() As String
        Get
            If mvarText IsNot Nothing Then Return mvarText
            Dim l As String = Label.TrimStart()
            If Code <> "" AndAlso l.StartsWith(Code) Then
                l = l.Substring(Code.Length)
                If Suffix <> "" AndAlso l.StartsWith("-" & Suffix) Then l = l.Substring(Suffix.Length + 1)
            End If
            Return l.Trim()
        End Get
    End Property

    Friend WriteOnly Property Text() As String
        Set(ByVal Value As String)
            mvarText = Value
        End Set
    End Property
End Class

''' <summary>
''' A choice list of GItem, built from a query: each item shows its code (with "-company" when
''' the company is shown) padded to the code length, then its label.
''' </summary>
Public Class GItemList
    Implements IEnumerable(Of GItem)

    Private ReadOnly mvarItems As New List(Of GItem)
    Private ReadOnly mvarDisplayCompanyCode As Boolean
    Private ReadOnly mvarSorted As Boolean

    Public Sub New(ByVal DisplayCompanyCode As Boolean, Optional ByVal IsSortedByCodeAndCompanyCode As Boolean = False)
        mvarDisplayCompanyCode = DisplayCompanyCode
        mvarSorted = IsSortedByCodeAndCompanyCode
    End Sub

    Public Sub Add(ByVal Item As GItem)
        If mvarSorted Then
            Dim i As Integer = mvarItems.FindIndex(Function(x) String.Compare(x.Code & "|" & x.Suffix, Item.Code & "|" & Item.Suffix, StringComparison.OrdinalIgnoreCase) > 0)
            If i >= 0 Then
                mvarItems.Insert(i, Item)
                Return
            End If
        End If
        mvarItems.Add(Item)
    End Sub

    Public ReadOnly Property Count() As Integer
        Get
            Return mvarItems.Count
        End Get
    End Property

    Public Function GetEnumerator() As IEnumerator(Of GItem) Implements IEnumerable(Of GItem).GetEnumerator
        Return mvarItems.GetEnumerator()
    End Function

    Private Function GetEnumeratorObject() As IEnumerator Implements IEnumerable.GetEnumerator
        Return mvarItems.GetEnumerator()
    End Function

    ''' <summary>
    ''' The list of the rows of Query (fields CodeField, CompanyCodeField, LabelField). DisplayCode
    ''' False shows the label alone; CodeLength is the width of the code column.
    ''' </summary>
    Public Shared Function MakeListCodeAndCompany(ByVal MDB As GMDB, ByVal IsSortedByCodeAndCompanyCode As Boolean, ByVal DisplayCompanyCode As Boolean, ByVal Query As String, ByVal CodeField As String, ByVal CompanyCodeField As String, ByVal LabelField As String, Optional ByVal DisplayCode As Boolean = True, Optional ByVal CodeLength As Integer = 5) As GItemList
        Dim list As New GItemList(DisplayCompanyCode, IsSortedByCodeAndCompanyCode)
        Dim rs As GMDBResultSet = Nothing
        If Not MDB.ExecuteQueryWithResultNoNbr(Query, rs) Then Return list
        Do While Not rs.EOF
            Dim code As String = GBString.ConvertFromSQL(rs.rdoColumns(CodeField).Value)
            Dim company As String = If(CompanyCodeField Is Nothing, "", GBString.ConvertFromSQL(rs.rdoColumns(CompanyCodeField).Value))
            Dim label As String = GBString.ConvertFromSQL(rs.rdoColumns(LabelField).Value)
            list.Add(list.MakeItem(code, company, label, DisplayCode, CodeLength))
            rs.MoveNext()
        Loop
        rs.Close()
        Return list
    End Function

    ''' <summary>The list of Code, CompanyCode and Label of TableName, limited by Where (a "WHERE ..." clause or Nothing).</summary>
    Public Shared Function MakeDefaultListCodeAndCompany(ByVal MDB As GMDB, ByVal DisplayCompanyCode As Boolean, ByVal TableName As String, ByVal Where As String, Optional ByVal DisplayCode As Boolean = True, Optional ByVal CodeLength As Integer = 5) As GItemList
        Dim query As String = "SELECT Code, CompanyCode, Label FROM " & TableName & " " & If(Where, "") & " ORDER BY Code, CompanyCode"
        Return MakeListCodeAndCompany(MDB, True, DisplayCompanyCode, query, "Code", "CompanyCode", "Label", DisplayCode, CodeLength)
    End Function

    ''' <summary>The list of the rows of Query, without company.</summary>
    Public Shared Function MakeListCodeOnly(ByVal MDB As GMDB, ByVal Query As String, ByVal CodeField As String, ByVal LabelField As String, Optional ByVal CodeLength As Integer = 5) As GItemList
        Return MakeListCodeAndCompany(MDB, False, False, Query, CodeField, Nothing, LabelField, True, CodeLength)
    End Function

    Private Function MakeItem(ByVal Code As String, ByVal Company As String, ByVal Label As String, ByVal DisplayCode As Boolean, ByVal CodeLength As Integer) As GItem
        Dim item As New GItem With {.Code = Code, .Suffix = Company}
        item.Text = Label
        If Not DisplayCode Then
            item.Label = Label
        Else
            Dim shown As String = If(mvarDisplayCompanyCode AndAlso Company <> "", Code & "-" & Company, Code)
            Dim width As Integer = If(CodeLength > 0, CodeLength + If(mvarDisplayCompanyCode, 3, 0), 0)
            item.Label = shown.PadRight(width) & " " & Label
        End If
        Return item
    End Function
End Class
