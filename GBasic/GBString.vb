''' <summary>
''' A string value as the database sees it. An empty string is NULL in SQL: VBtoSQL gives NULL,
''' VBtoSQLEgal gives " IS NULL" and VBtoSQLDiff " IS NOT NULL"; otherwise the value is quoted
''' with its quotes doubled.
''' </summary>
Public Class GBString
    Private mvarValue As String = ""

    Public Sub New()
    End Sub

    Public Sub New(ByVal Value As String)
        Me.Value = Value
    End Sub

    Public Property Value() As String
        Get
            Return mvarValue
        End Get
        Set(ByVal Value As String)
            mvarValue = If(Value, "")
        End Set
    End Property

    Public Overrides Function ToString() As String
        Return mvarValue
    End Function

    ''' <summary>Quoted SQL literal of the value, NULL when it is empty.</summary>
    Public Function VBtoSQL() As String
        Return VBtoSQL(mvarValue)
    End Function

    Public Shared Function VBtoSQL(ByVal Value As String) As String
        If String.IsNullOrEmpty(Value) Then Return "NULL"
        Return "'" & Value.Replace("'", "''") & "'"
    End Function

    ''' <summary>The value as text of a Crystal Reports formula string (GGBasic.VBtoCR).</summary>
    Public Function VBtoCR() As String
        Return GBGlobal.GB.VBtoCR(mvarValue)
    End Function

    ''' <summary>The comparison to append after a column name: "='x'" or " IS NULL".</summary>
    Public Function VBtoSQLEgal() As String
        Return VBtoSQLEgal(mvarValue)
    End Function

    Public Shared Function VBtoSQLEgal(ByVal Value As String) As String
        If String.IsNullOrEmpty(Value) Then Return " IS NULL"
        Return "=" & VBtoSQL(Value)
    End Function

    ''' <summary>The negative comparison: "&lt;&gt;'x'" or " IS NOT NULL".</summary>
    Public Function VBtoSQLDiff() As String
        If String.IsNullOrEmpty(mvarValue) Then Return " IS NOT NULL"
        Return "<>" & VBtoSQL(mvarValue)
    End Function

    ''' <summary>Reads a column value (or the column itself); NULL reads as "", CHAR padding is trimmed.</summary>
    Public Sub SQLToVB(ByVal Column As Object)
        mvarValue = ConvertFromSQL(Column)
    End Sub

    Public Shared Function ConvertFromSQL(ByVal Column As Object) As String
        Dim v As Object = SQLValue.Of(Column)
        If v Is Nothing Then Return ""
        Return CStr(v).TrimEnd(" "c)
    End Function

    ''' <summary>
    ''' The value as a quoted LIKE pattern: * becomes %, ? becomes _, quotes are doubled.
    ''' StartsWith adds a trailing %, so the pattern matches every value that begins with it.
    ''' </summary>
    Public Function TranslateLikeCriteria(ByVal StartsWith As Boolean) As String
        Return TranslateLikeCriteria(mvarValue, StartsWith)
    End Function

    Public Shared Function TranslateLikeCriteria(ByVal Value As String, ByVal StartsWith As Boolean) As String
        Dim pattern As String = If(Value, "").Replace("*", "%").Replace("?", "_")
        If StartsWith AndAlso Not pattern.EndsWith("%") Then pattern &= "%"
        Return "'" & pattern.Replace("'", "''") & "'"
    End Function

    ''' <summary>1-based position of the last occurrence of Search, 0 when absent.</summary>
    Public Function LastPosition(ByVal Search As String) As Integer
        Return InStrRev(mvarValue, Search)
    End Function
End Class

''' <summary>Reads what the callers hand to SQLToVB: a raw value, DBNull, or a result-set column.</summary>
Friend Module SQLValue
    Public Function [Of](ByVal Column As Object) As Object
        Dim v As Object = Column
        If TypeOf v Is GMDBColumn Then v = DirectCast(v, GMDBColumn).Value
        If v Is Nothing OrElse IsDBNull(v) Then Return Nothing
        Return v
    End Function
End Module
