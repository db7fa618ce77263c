''' <summary>
''' The rows a GMDB query returned, read with a cursor as an RDO result set is:
''' rdoColumns(name).Value of the current row, MoveNext until EOF.
''' </summary>
Public Class GMDBResultSet
    Private ReadOnly _table As DataTable
    Private _position As Integer

    Friend Sub New(ByVal table As DataTable)
        _table = table
    End Sub

    ''' <summary>The column Name (or index) of the current row.</summary>
    Public Function rdoColumns(ByVal Name As Object) As GMDBColumn
        If EOF Then Throw New InvalidOperationException("No current row")
        Return New GMDBColumn(_table.Rows(_position)(Name))
    End Function

    Public Function get_rdoColumns(ByVal Name As Object) As GMDBColumn
        Return rdoColumns(Name)
    End Function

    Public ReadOnly Property EOF() As Boolean
        Get
            Return _position >= _table.Rows.Count
        End Get
    End Property

    Public Sub MoveNext()
        If Not EOF Then _position += 1
    End Sub

    Public Sub MoveFirst()
        _position = 0
    End Sub

    Public Sub Close()
        _position = _table.Rows.Count
    End Sub
End Class

''' <summary>One column of the current row of a GMDBResultSet: Value is DBNull for NULL.</summary>
Public Class GMDBColumn
    Private ReadOnly _value As Object

    Friend Sub New(ByVal value As Object)
        _value = value
    End Sub

    Public ReadOnly Property Value() As Object
        Get
            Return _value
        End Get
    End Property
End Class
