''' <summary>
''' A table of values kept in memory that a TrueDBGrid shows (BindToGrid): row and column
''' numbers count from the lower bounds given to Redim (0 for columns added by AddColumn).
''' </summary>
Public Class GXArray
    Private ReadOnly _table As New DataTable
    Private _firstRow, _firstColumn As Integer

    ''' <summary>Rows FirstRow..LastRow and columns FirstColumn..LastColumn, of any type, all empty.</summary>
    Public Sub [Redim](ByVal FirstRow As Integer, ByVal LastRow As Integer, ByVal FirstColumn As Integer, ByVal LastColumn As Integer)
        _table.Rows.Clear()
        _table.Columns.Clear()
        _firstRow = FirstRow
        _firstColumn = FirstColumn
        AddColumn(GetType(Object), LastColumn - FirstColumn + 1)
        NumberOfRows = LastRow - FirstRow + 1
    End Sub

    ''' <summary>Adds Count columns of Type after the last one.</summary>
    Public Sub AddColumn(ByVal Type As Type, Optional ByVal Count As Integer = 1)
        For i As Integer = 1 To Count
            _table.Columns.Add(CStr(_table.Columns.Count), Type)
        Next
    End Sub

    Public Sub AddColumnsRange(ByVal Types() As Type)
        For Each type As Type In Types
            AddColumn(type)
        Next
    End Sub

    Public Property NumberOfRows As Integer
        Get
            Return _table.Rows.Count
        End Get
        Set(ByVal value As Integer)
            While _table.Rows.Count > value
                _table.Rows.RemoveAt(_table.Rows.Count - 1)
            End While
            While _table.Rows.Count < value
                _table.Rows.Add(_table.NewRow())
            End While
        End Set
    End Property

    Public Sub RemoveRowAt(ByVal Row As Integer)
        _table.Rows.RemoveAt(Row - _firstRow)
    End Sub

    Public Property Value(ByVal Row As Integer, ByVal Column As Integer) As Object
        Get
            Return _table.Rows(Row - _firstRow)(Column - _firstColumn)
        End Get
        Set(ByVal value As Object)
            _table.Rows(Row - _firstRow)(Column - _firstColumn) = If(value, DBNull.Value)
        End Set
    End Property

    ''' <summary>The grid shows the table, column i of the grid on column i of the table.</summary>
    Public Sub BindToGrid(ByVal Grid As C1.Win.C1TrueDBGrid.C1TrueDBGrid)
        For i As Integer = 0 To _table.Columns.Count - 1
            Grid.Columns(i).DataField = _table.Columns(i).ColumnName
        Next
        Grid.DataSource = _table
    End Sub
End Class
