''' <summary>
''' Drives a TrueDBGrid (List) that shows the rows of a query (Req) on a database (Init's DSN),
''' reached through GBasic. Column widths are in twips, as the forms were laid out.
''' </summary>
Public Class GTDBGrid
    Private Const TwipsPerPixel As Integer = 15
    Public Property List As C1.Win.C1TrueDBGrid.C1TrueDBGrid
    Public Property Req As String = ""
    ''' <summary>True: a grid whose form has mapped no column gets the query's fields as columns; the columns the form mapped always stay.</summary>
    Public Property bResetGrid As Boolean = True
    Private _database As GBasic.GMDB

    ''' <summary>
    ''' Opens the database of DSN and shows Req. FetchSize and Delay (024 frmOrderList gives 10 and
    ''' 0.2) have no use that their callers show; the whole result is read at once.
    ''' </summary>
    Public Function Init(ByVal DSN As String, Optional ByVal FetchSize As Integer = 0, Optional ByVal Delay As Double = 0) As Boolean
        _database = New GBasic.GMDB
        If Not _database.Init(DSN) Then Return False
        Refresh()
        Return True
    End Function

    ''' <summary>Runs Req again and shows its rows (none when Req is empty).</summary>
    Public Sub Refresh()
        Dim table As New DataTable
        If Req <> "" AndAlso Not _database.ExecuteQueryWithResultNoNbr(Req, table) Then table = New DataTable
        RowCount = table.Rows.Count
        If bResetGrid AndAlso List.ColumnCount = 0 Then
            For i As Integer = 0 To table.Columns.Count - 1
                List.Columns(i).DataField = table.Columns(i).ColumnName
                List.Columns(i).Caption = table.Columns(i).ColumnName
            Next
        End If
        List.DataSource = table
    End Sub

    ''' <summary>The rows the query gave, set by Refresh (-1 would mean unknown, and the caller counts them).</summary>
    Public Property RowCount As Integer

    Public WriteOnly Property MultipleSelect As Boolean
        Set(ByVal value As Boolean)
            List.MultiSelect = If(value, C1.Win.C1TrueDBGrid.MultiSelectEnum.Simple, C1.Win.C1TrueDBGrid.MultiSelectEnum.None)
        End Set
    End Property

    Public WriteOnly Property FontSize As Single
        Set(ByVal value As Single)
            List.Font = New Font(List.Font.FontFamily, value)
        End Set
    End Property

    ''' <summary>The selected rows (their bookmarks), in row order; items count from 1.</summary>
    Public ReadOnly Property SelBookmarks As Collection
        Get
            Dim rows As New List(Of Integer)
            For Each row As DataGridViewRow In List.SelectedRows
                rows.Add(row.Index)
            Next
            rows.Sort()
            Dim result As New Collection
            For Each row As Integer In rows
                result.Add(row)
            Next
            Return result
        End Get
    End Property

    Public Sub SelectAllRows()
        List.SelectAll()
    End Sub

    Public ReadOnly Property MapColumn(ByVal Index As Integer) As GTDBColumn
        Get
            Return New GTDBColumn(List, Index)
        End Get
    End Property

    ''' <summary>A grid without 3-D borders.</summary>
    Public Shared Sub SetFlatStyle(ByVal Grid As C1.Win.C1TrueDBGrid.C1TrueDBGrid)
        Grid.BorderStyle = BorderStyle.FixedSingle
        Grid.CellBorderStyle = DataGridViewCellBorderStyle.Single
        Grid.ColumnHeadersBorderStyle = DataGridViewHeaderBorderStyle.Single
        Grid.RowHeadersBorderStyle = DataGridViewHeaderBorderStyle.Single
    End Sub

    ''' <summary>A column of the grid: its data (field, caption, format) and how it is shown.</summary>
    Public Class GTDBColumn
        Private ReadOnly _grid As C1.Win.C1TrueDBGrid.C1TrueDBGrid
        Private ReadOnly _index As Integer

        Friend Sub New(ByVal Grid As C1.Win.C1TrueDBGrid.C1TrueDBGrid, ByVal Index As Integer)
            _grid = Grid
            _index = Index
        End Sub

        Private ReadOnly Property Display As C1.Win.C1TrueDBGrid.C1DisplayColumn
            Get
                Return _grid.Splits(0).DisplayColumns(_index)
            End Get
        End Property

        Public WriteOnly Property DataField As String
            Set(ByVal value As String)
                _grid.Columns(_index).DataField = value
                ' The grid reads a column's field when it is bound: bound again, the column shows its new field.
                Dim source As Object = _grid.DataSource
                _grid.DataSource = Nothing
                _grid.DataSource = source
            End Set
        End Property

        Public WriteOnly Property Caption As String
            Set(ByVal value As String)
                _grid.Columns(_index).Caption = value
            End Set
        End Property

        Public WriteOnly Property NumberFormat As String
            Set(ByVal value As String)
                _grid.Columns(_index).NumberFormat = value
            End Set
        End Property

        Public WriteOnly Property Width As Integer
            Set(ByVal value As Integer)
                Display.Width = Math.Max(1, value \ TwipsPerPixel)
            End Set
        End Property

        ''' <summary>0 left, 1 right, 2 centred.</summary>
        Public WriteOnly Property Alignment As C1.Win.C1TrueDBGrid.AlignHorzEnum
            Set(ByVal value As C1.Win.C1TrueDBGrid.AlignHorzEnum)
                Display.Style.HorizontalAlignment = value
            End Set
        End Property

        Public WriteOnly Property HeadBackColor As Color
            Set(ByVal value As Color)
                Display.HeadingStyle.BackColor = value
            End Set
        End Property

        Public WriteOnly Property Visible As Boolean
            Set(ByVal value As Boolean)
                Display.Visible = value
            End Set
        End Property
    End Class
End Class
