' Stand-in for DAO.Recordset (DAO/Jet, which does not exist here). GBasic.GMDBDAO fills it with the
' rows it read through its SQLite connection; callers walk it with EOF, MoveNext and Fields(name).Value.
Public Class Recordset
    Private ReadOnly _table As DataTable
    Private _position As Integer

    Public Sub New(ByVal table As DataTable)
        _table = table
    End Sub

    Public ReadOnly Property EOF() As Boolean
        Get
            Return _table Is Nothing OrElse _position >= _table.Rows.Count
        End Get
    End Property

    Public Sub MoveNext()
        _position += 1
    End Sub

    Public ReadOnly Property Fields(ByVal name As Object) As Field
        Get
            Return New Field(_table.Rows(_position)(name))
        End Get
    End Property

    Public Sub Close()
        _position = _table.Rows.Count
    End Sub
End Class

' Stand-in for DAO.Field: the value of one column in the current row (DBNull for NULL).
Public Class Field
    Private ReadOnly _value As Object

    Public Sub New(ByVal value As Object)
        _value = value
    End Sub

    Public ReadOnly Property Value() As Object
        Get
            Return _value
        End Get
    End Property
End Class
