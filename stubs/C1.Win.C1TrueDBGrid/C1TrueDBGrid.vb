' Stand-in for ComponentOne's TrueDBGrid (C1.Win.C1TrueDBGrid), which no package serves: a grid on
' the Windows Forms DataGridView with the members and events that GUI (GTDBGrid, GXArray) and the
' forms of 005 and 024 use. Columns are made on first use of their index and bound by DataField; a
' column whose NumberFormat is "FormatText Event" has its cells formatted by the FormatText event,
' another NumberFormat as Visual Basic's Format reads it, and a column whose ValueItems translate
' shows the DisplayValue of the item matching the cell.
' Bookmarks are row indexes. The designer's layout settings (PropBag, print and preview settings,
' images) are kept and not used.
Imports System.Drawing.Printing

Public Enum MultiSelectEnum
    None = 0
    Simple = 1
End Enum

Public Enum MarqueeEnum
    HighlightRow = 3
    FloatingEditor = 6
End Enum

Public Enum AlignHorzEnum
    Near = 0
    Far = 1
    Center = 2
End Enum

Public Enum RowSizingEnum
    None = 0
End Enum

Public Enum PresentationEnum
    Normal = 0
    CheckBox = 4
End Enum

Public Class C1TrueDBGrid
    Inherits DataGridView

    Public Event HeadClick As EventHandler(Of ColEventArgs)
    Public Event RowColChange As EventHandler(Of RowColChangeEventArgs)
    Public Event SelChange As EventHandler(Of CancelEventArgs)
    Public Event FormatText As EventHandler(Of FormatTextEventArgs)
    Public Event FetchRowStyle As EventHandler(Of FetchRowStyleEventArgs)
    Public Event FetchCellStyle As EventHandler(Of FetchCellStyleEventArgs)
    Public Event AfterColUpdate As EventHandler(Of ColEventArgs)
    Public Event BeforeColUpdate As EventHandler(Of BeforeColUpdateEventArgs)

    ''' <summary>
    ''' Apart from FetchRowStyles, the settings from here to MarqueeStyle are only stored in this
    ''' stub and change nothing on screen, while the TrueDBGrid applies them to how its grid looks
    ''' and behaves.
    ''' </summary>
    Public Property AllowColMove As Boolean
    Public Property AllowColSelect As Boolean
    Public Property AllowFilter As Boolean
    Public Property AllowRowSelect As Boolean = True
    Public Property AllowSort As Boolean
    Public Property AllowRowSizing As RowSizingEnum
    Public Property CaptionHeight As Integer
    Public Property ExtendRightColumn As Boolean
    Public Property FetchRowStyles As Boolean
    Public Property GroupByCaption As String
    Public Property MarqueeStyle As MarqueeEnum
    Public Property PropBag As String
    Public ReadOnly Property Images As New List(Of Image)
    Public ReadOnly Property PreviewInfo As New PreviewInfo
    Public ReadOnly Property PrintInfo As New PrintInfo
    Public ReadOnly Property Splits As New List(Of Split) From {New Split(Me)}
    Private ReadOnly _columns As New C1DataColumnCollection(Me)
    Private _lastRow As Integer = -1
    Private _undoing As Boolean

    Public Sub New()
        AutoGenerateColumns = False
        AllowUserToAddRows = False
        AllowUserToDeleteRows = False
        SelectionMode = DataGridViewSelectionMode.FullRowSelect
        MyBase.MultiSelect = False
    End Sub

    Public Shadows ReadOnly Property Columns As C1DataColumnCollection
        Get
            Return _columns
        End Get
    End Property

    Public Property AllowUpdate As Boolean
        Get
            Return Not [ReadOnly]
        End Get
        Set(ByVal value As Boolean)
            [ReadOnly] = Not value
        End Set
    End Property

    Public Property RecordSelectors As Boolean
        Get
            Return RowHeadersVisible
        End Get
        Set(ByVal value As Boolean)
            RowHeadersVisible = value
        End Set
    End Property

    Public Property RowHeight As Integer
        Get
            Return RowTemplate.Height
        End Get
        Set(ByVal value As Integer)
            ' Mono draws no text in a row lower than its font and the cell's borders.
            If value > 0 Then RowTemplate.Height = Math.Max(value, Font.Height + 2)
        End Set
    End Property

    Public Shadows Property MultiSelect As MultiSelectEnum
        Get
            Return If(MyBase.MultiSelect, MultiSelectEnum.Simple, MultiSelectEnum.None)
        End Get
        Set(ByVal value As MultiSelectEnum)
            MyBase.MultiSelect = value <> MultiSelectEnum.None
        End Set
    End Property

    ''' <summary>The current row (-1 when the grid is empty).</summary>
    Public Property Bookmark As Integer
        Get
            Return If(CurrentCell Is Nothing, -1, CurrentCell.RowIndex)
        End Get
        Set(ByVal value As Integer)
            If value < 0 OrElse value >= Rows.Count Then Return
            Dim column As Integer = If(CurrentCell Is Nothing, FirstVisibleColumn(), CurrentCell.ColumnIndex)
            If column >= 0 Then CurrentCell = Rows(value).Cells(column)
        End Set
    End Property

    Public Property Row As Integer
        Get
            Return Bookmark
        End Get
        Set(ByVal value As Integer)
            Bookmark = value
        End Set
    End Property

    ''' <summary>The rows the grid holds.</summary>
    Public ReadOnly Property VisibleRows As Integer
        Get
            ' This counts every row the grid holds, while the TrueDBGrid's VisibleRows counts only
            ' the rows that fit in its display.
            Return Rows.Count
        End Get
    End Property

    Public Sub MoveFirst()
        Bookmark = 0
    End Sub

    Public Sub MovePrevious()
        Bookmark = Bookmark - 1
    End Sub

    ''' <summary>Goes Offset rows from the row StartBookmark.</summary>
    Public Sub MoveRelative(ByVal Offset As Integer, ByVal StartBookmark As Object)
        Bookmark = CInt(StartBookmark) + Offset
    End Sub

    Private Function FirstVisibleColumn() As Integer
        For Each column As DataGridViewColumn In MyBase.Columns
            If column.Visible Then Return column.Index
        Next
        Return -1
    End Function

    ''' <summary>A column bound to Boolean values shows check boxes.</summary>
    Protected Overrides Sub OnDataBindingComplete(ByVal e As DataGridViewBindingCompleteEventArgs)
        Dim table As DataTable = TryCast(DataSource, DataTable)
        If table IsNot Nothing Then
            For i As Integer = 0 To MyBase.Columns.Count - 1
                Dim column As DataGridViewColumn = MyBase.Columns(i)
                If TypeOf column Is DataGridViewTextBoxColumn AndAlso table.Columns.Contains(column.DataPropertyName) AndAlso table.Columns(column.DataPropertyName).DataType Is GetType(Boolean) Then
                    MyBase.Columns.RemoveAt(i)
                    MyBase.Columns.Insert(i, New DataGridViewCheckBoxColumn With {.DataPropertyName = column.DataPropertyName, .HeaderText = column.HeaderText,
                                                                                  .Width = column.Width, .Visible = column.Visible})
                End If
            Next
        End If
        MyBase.OnDataBindingComplete(e)
    End Sub

    Protected Overrides Sub OnColumnHeaderMouseClick(ByVal e As DataGridViewCellMouseEventArgs)
        MyBase.OnColumnHeaderMouseClick(e)
        RaiseEvent HeadClick(Me, New ColEventArgs(e.ColumnIndex))
    End Sub

    Protected Overrides Sub OnCurrentCellChanged(ByVal e As EventArgs)
        MyBase.OnCurrentCellChanged(e)
        If CurrentCell Is Nothing Then Return
        Dim args As New RowColChangeEventArgs(_lastRow)
        _lastRow = CurrentCell.RowIndex
        RaiseEvent RowColChange(Me, args)
    End Sub

    Protected Overrides Sub OnSelectionChanged(ByVal e As EventArgs)
        MyBase.OnSelectionChanged(e)
        RaiseEvent SelChange(Me, New CancelEventArgs)
    End Sub

    Protected Overrides Sub OnCellValidating(ByVal e As DataGridViewCellValidatingEventArgs)
        MyBase.OnCellValidating(e)
        If Not IsCurrentCellDirty Then Return
        Dim args As New BeforeColUpdateEventArgs(e.ColumnIndex)
        RaiseEvent BeforeColUpdate(Me, args)
        If args.Cancel Then
            e.Cancel = True
            CancelEdit()
        End If
    End Sub

    ''' <summary>A check box's new value goes through BeforeColUpdate first (a cancel puts the old one back).</summary>
    Protected Overrides Sub OnCellValueChanged(ByVal e As DataGridViewCellEventArgs)
        MyBase.OnCellValueChanged(e)
        If e.RowIndex < 0 OrElse CurrentCell Is Nothing OrElse e.RowIndex <> CurrentCell.RowIndex OrElse _undoing Then Return
        If TypeOf CurrentCell Is DataGridViewCheckBoxCell Then
            Dim args As New BeforeColUpdateEventArgs(e.ColumnIndex)
            RaiseEvent BeforeColUpdate(Me, args)
            If args.Cancel Then
                _undoing = True : CurrentCell.Value = Not CBool(CurrentCell.Value) : _undoing = False
                Return
            End If
        End If
        RaiseEvent AfterColUpdate(Me, New ColEventArgs(e.ColumnIndex))
    End Sub

    Protected Overrides Sub OnCurrentCellDirtyStateChanged(ByVal e As EventArgs)
        MyBase.OnCurrentCellDirtyStateChanged(e)
        ' A check box is updated as soon as it is clicked, as the TrueDBGrid does.
        If IsCurrentCellDirty AndAlso TypeOf CurrentCell Is DataGridViewCheckBoxCell Then CommitEdit(DataGridViewDataErrorContexts.Commit)
    End Sub

    Protected Overrides Sub OnCellContentClick(ByVal e As DataGridViewCellEventArgs)
        MyBase.OnCellContentClick(e)
        ' Mono makes no check box dirty: the click's edit is ended here, which updates it.
        If IsCurrentCellInEditMode AndAlso TypeOf CurrentCell Is DataGridViewCheckBoxCell Then EndEdit()
    End Sub

    Protected Overrides Sub OnCellFormatting(ByVal e As DataGridViewCellFormattingEventArgs)
        MyBase.OnCellFormatting(e)
        If e.RowIndex < 0 OrElse e.ColumnIndex < 0 Then Return
        Dim column As C1DataColumn = _columns(e.ColumnIndex)
        If column.ValueItems.Translate Then
            Dim text As String = If(e.Value Is Nothing OrElse IsDBNull(e.Value), "", CStr(e.Value))
            For Each item As ValueItem In column.ValueItems.Values
                If CStr(item.Value) = text Then
                    e.Value = If(TypeOf item.DisplayValue Is String, item.DisplayValue, "")
                    e.FormattingApplied = True
                    Exit For
                End If
            Next
        End If
        If column.NumberFormat = "FormatText Event" Then
            Dim args As New FormatTextEventArgs(e.ColumnIndex, e.RowIndex, If(e.Value Is Nothing OrElse IsDBNull(e.Value), "", CStr(e.Value)))
            RaiseEvent FormatText(Me, args)
            e.Value = args.Value
            e.FormattingApplied = True
        ElseIf column.NumberFormat <> "" AndAlso Not e.FormattingApplied AndAlso Not IsDBNull(e.Value) Then
            ' A named format ("Short Date", "Currency"...) or a pattern, as Visual Basic's Format reads it.
            e.Value = Format(e.Value, column.NumberFormat)
            e.FormattingApplied = True
        End If
        Dim style As Style = column.DisplayStyle
        If Not style.BackColor.IsEmpty Then e.CellStyle.BackColor = style.BackColor
        e.CellStyle.Alignment = {DataGridViewContentAlignment.MiddleLeft, DataGridViewContentAlignment.MiddleRight, DataGridViewContentAlignment.MiddleCenter}(style.HorizontalAlignment)
        Dim fetched As New Style
        If FetchRowStyles Then RaiseEvent FetchRowStyle(Me, New FetchRowStyleEventArgs(e.RowIndex, fetched))
        RaiseEvent FetchCellStyle(Me, New FetchCellStyleEventArgs(e.RowIndex, fetched))
        If Not fetched.BackColor.IsEmpty Then e.CellStyle.BackColor = fetched.BackColor
        If Not fetched.ForeColor.IsEmpty Then e.CellStyle.ForeColor = fetched.ForeColor
    End Sub

    ''' <summary>The grid's own column at Index, made (with the ones before it) when missing.</summary>
    Friend Function GridColumn(ByVal Index As Integer) As DataGridViewColumn
        While MyBase.Columns.Count <= Index
            MyBase.Columns.Add(New DataGridViewTextBoxColumn With {.SortMode = DataGridViewColumnSortMode.NotSortable})
        End While
        Return MyBase.Columns(Index)
    End Function
End Class

''' <summary>A data column: what it shows and the values of its cells.</summary>
Public Class C1DataColumn
    Private ReadOnly _grid As C1TrueDBGrid
    Private ReadOnly _index As Integer
    Public Property NumberFormat As String = ""
    Public ReadOnly Property ValueItems As New ValueItems
    Friend ReadOnly DisplayStyle As New Style

    Friend Sub New(ByVal Grid As C1TrueDBGrid, ByVal Index As Integer)
        _grid = Grid
        _index = Index
    End Sub

    Public Property Caption As String
        Get
            Return _grid.GridColumn(_index).HeaderText
        End Get
        Set(ByVal value As String)
            _grid.GridColumn(_index).HeaderText = value
        End Set
    End Property

    Public Property DataField As String
        Get
            Return _grid.GridColumn(_index).DataPropertyName
        End Get
        Set(ByVal value As String)
            _grid.GridColumn(_index).DataPropertyName = value
        End Set
    End Property

    ''' <summary>The value in the current row.</summary>
    Public Property Value As Object
        Get
            Return CellValue(_grid.Bookmark)
        End Get
        Set(ByVal value As Object)
            _grid.Rows(_grid.Bookmark).Cells(_index).Value = value
        End Set
    End Property

    ''' <summary>The text in the current row.</summary>
    Public ReadOnly Property Text As String
        Get
            Return CellText(_grid.Bookmark)
        End Get
    End Property

    Public Function CellValue(ByVal Row As Object) As Object
        Dim n As Integer = CInt(Row)
        If n < 0 OrElse n >= _grid.Rows.Count Then Return Nothing
        _grid.GridColumn(_index)
        Return _grid.Rows(n).Cells(_index).Value
    End Function

    Public Function CellText(ByVal Row As Object) As String
        Dim value As Object = CellValue(Row)
        Return If(value Is Nothing OrElse IsDBNull(value), "", CStr(value))
    End Function
End Class

Public Class C1DataColumnCollection
    Private ReadOnly _grid As C1TrueDBGrid
    Private ReadOnly _columns As New Dictionary(Of Integer, C1DataColumn)

    Friend Sub New(ByVal Grid As C1TrueDBGrid)
        _grid = Grid
    End Sub

    Default Public ReadOnly Property Item(ByVal Index As Integer) As C1DataColumn
        Get
            If Not _columns.ContainsKey(Index) Then _columns.Add(Index, New C1DataColumn(_grid, Index))
            Return _columns(Index)
        End Get
    End Property

    Public Sub Clear()
        _grid.DataSource = Nothing
        CType(_grid, DataGridView).Columns.Clear()
        _columns.Clear()
    End Sub
End Class

''' <summary>A view of the grid: how its columns are shown.</summary>
Public Class Split
    Private ReadOnly _grid As C1TrueDBGrid

    Friend Sub New(ByVal Grid As C1TrueDBGrid)
        _grid = Grid
    End Sub

    Public ReadOnly Property DisplayColumns As C1DisplayColumnCollection
        Get
            Return New C1DisplayColumnCollection(_grid)
        End Get
    End Property
End Class

Public Class C1DisplayColumnCollection
    Private ReadOnly _grid As C1TrueDBGrid

    Friend Sub New(ByVal Grid As C1TrueDBGrid)
        _grid = Grid
    End Sub

    Default Public ReadOnly Property Item(ByVal Index As Integer) As C1DisplayColumn
        Get
            Return New C1DisplayColumn(_grid, Index)
        End Get
    End Property
End Class

Public Class C1DisplayColumn
    Private ReadOnly _grid As C1TrueDBGrid
    Private ReadOnly _index As Integer

    Friend Sub New(ByVal Grid As C1TrueDBGrid, ByVal Index As Integer)
        _grid = Grid
        _index = Index
    End Sub

    Public ReadOnly Property Style As Style
        Get
            Return _grid.Columns(_index).DisplayStyle
        End Get
    End Property

    Public ReadOnly Property HeadingStyle As Style
        Get
            Return New Style(_grid.GridColumn(_index).HeaderCell.Style)
        End Get
    End Property

    ''' <summary>In pixels.</summary>
    Public Property Width As Integer
        Get
            Return _grid.GridColumn(_index).Width
        End Get
        Set(ByVal value As Integer)
            ' The grid takes columns narrower than a DataGridView's default minimum (a hidden-looking 1 pixel).
            Dim column As Windows.Forms.DataGridViewColumn = _grid.GridColumn(_index)
            If value < column.MinimumWidth Then column.MinimumWidth = Math.Max(2, value)
            column.Width = Math.Max(column.MinimumWidth, value)
        End Set
    End Property

    Public Property Visible As Boolean
        Get
            Return _grid.GridColumn(_index).Visible
        End Get
        Set(ByVal value As Boolean)
            _grid.GridColumn(_index).Visible = value
        End Set
    End Property
End Class

''' <summary>Colours of cells; a heading style writes through to the column's heading.</summary>
Public Class Style
    Private ReadOnly _cellStyle As DataGridViewCellStyle
    Private _backColor, _foreColor As Color
    Public Property HorizontalAlignment As AlignHorzEnum

    Public Sub New()
    End Sub

    Friend Sub New(ByVal CellStyle As DataGridViewCellStyle)
        _cellStyle = CellStyle
    End Sub

    Public Property BackColor As Color
        Get
            Return _backColor
        End Get
        Set(ByVal value As Color)
            _backColor = value
            If _cellStyle IsNot Nothing Then _cellStyle.BackColor = value
        End Set
    End Property

    Public Property ForeColor As Color
        Get
            Return _foreColor
        End Get
        Set(ByVal value As Color)
            _foreColor = value
            If _cellStyle IsNot Nothing Then _cellStyle.ForeColor = value
        End Set
    End Property
End Class

Public Class ValueItems
    Public Property Translate As Boolean
    ''' <summary>
    ''' Validate, CycleOnClick and Presentation are only stored in this stub. The TrueDBGrid uses
    ''' them to check input, to cycle values on a click and to choose how items are shown, for
    ''' example as check boxes.
    ''' </summary>
    Public Property Validate As Boolean
    Public Property CycleOnClick As Boolean
    Public Property Presentation As PresentationEnum
    Public ReadOnly Property Values As New List(Of ValueItem)
End Class

Public Class ValueItem
    Public Property Value As Object
    Public Property DisplayValue As Object

    Public Sub New()
    End Sub

    Public Sub New(ByVal Value As Object, ByVal DisplayValue As Object)
        Me.Value = Value
        Me.DisplayValue = DisplayValue
    End Sub
End Class

Public Class PreviewInfo
    Public Property Location As Point
    Public Property Size As Size
    Public Property ZoomFactor As Double
End Class

Public Class PrintInfo
    Public Property PageSettings As PageSettings
End Class

Public Class ColEventArgs
    Inherits EventArgs
    Public ReadOnly Property ColIndex As Integer

    Public Sub New(ByVal ColIndex As Integer)
        Me.ColIndex = ColIndex
    End Sub
End Class

Public Class BeforeColUpdateEventArgs
    Inherits ColEventArgs
    Public Property Cancel As Boolean

    Public Sub New(ByVal ColIndex As Integer)
        MyBase.New(ColIndex)
    End Sub
End Class

Public Class RowColChangeEventArgs
    Inherits EventArgs
    Public ReadOnly Property LastRow As Integer

    Public Sub New(ByVal LastRow As Integer)
        Me.LastRow = LastRow
    End Sub
End Class

''' <summary>
''' This stub's arguments have no Cancel, so a SelChange handler cannot refuse the new selection as
''' the TrueDBGrid's CancelEventArgs allows.
''' </summary>
Public Class CancelEventArgs
    Inherits EventArgs
End Class

Public Class FormatTextEventArgs
    Inherits ColEventArgs
    Public ReadOnly Property Row As Integer
    Public Property Value As String

    Public Sub New(ByVal ColIndex As Integer, ByVal Row As Integer, ByVal Value As String)
        MyBase.New(ColIndex)
        Me.Row = Row
        Me.Value = Value
    End Sub
End Class

Public Class FetchRowStyleEventArgs
    Inherits EventArgs
    Public ReadOnly Property Row As Integer
    Public ReadOnly Property CellStyle As Style

    Public Sub New(ByVal Row As Integer, ByVal CellStyle As Style)
        Me.Row = Row
        Me.CellStyle = CellStyle
    End Sub
End Class

Public Class FetchCellStyleEventArgs
    Inherits FetchRowStyleEventArgs

    Public Sub New(ByVal Row As Integer, ByVal CellStyle As Style)
        MyBase.New(Row, CellStyle)
    End Sub
End Class
