' Stand-in for the FarPoint Calendar Objects ActiveX control (fpCalendar, its interop assemblies
' AxCalObjXLib and CalObjXLib), which can't be had here. It draws one month: a bar with the month and
' year between a previous and a next button, the day names, and a cell per day with its number and
' its text in its colour (the DayArea element of that day). It keeps the members that 005's
' frmSendingAD and frmDateTransmission use: the shown month and year, the date range (the months from
' DateMin's to DateMax's), and a text and colours per element. A click on a day, a button or an arrow
' key changes the date: ViewChange when the month changes (the day texts of the old month are
' dropped), then Change; a double click on a day raises DblClick. Until a date is set none is shown,
' so the first one raises ViewChange.
Namespace CalObjXLib
    Public Enum ElementConstants
        Toolbar
        DayNameArea
        TodayArea
        DayArea
        CellArea
    End Enum

    Public Enum FormatConstants
        ShowDateFormat
    End Enum

    Public Enum ElementTextStyleConstants
        SingleLineTextStyle
        WordWrapTextStyle
    End Enum
End Namespace

Namespace AxCalObjXLib
    Public Class _DfpCalendarEvents_ChangeEvent
        Public oldDay, oldMonth, oldYear, newDay, newMonth, newYear As Short
    End Class

    Public Class _DfpCalendarEvents_ViewChangeEvent
        Public newMonth, newYear As Short
    End Class

    Public Class _DfpCalendarEvents_DblClickEvent
        Public currentDay, currentMonth, currentYear As Short
    End Class

    Public Class AxfpCalendar
        Inherits Control
        Implements System.ComponentModel.ISupportInitialize

        Public Event Change(ByVal sender As Object, ByVal e As _DfpCalendarEvents_ChangeEvent)
        Public Event ViewChange(ByVal sender As Object, ByVal e As _DfpCalendarEvents_ViewChangeEvent)
        Public Event DblClick(ByVal sender As Object, ByVal e As _DfpCalendarEvents_DblClickEvent)

        Private Class ElementState
            Public Text As String = ""
            Public ForeColor As Color = Color.Black
            Public BackColor As Color = Color.White
            Public TextStyle As CalObjXLib.ElementTextStyleConstants
            Public TextWrap As Boolean
        End Class

        Private ReadOnly _elements As New Dictionary(Of String, ElementState)
        Private _current, _min As Date
        Private _max As Date = Date.MaxValue

        Public Property OcxState As AxHost.State
        Public Property DisplayFormat As CalObjXLib.FormatConstants
        Public Property Element As CalObjXLib.ElementConstants
        Public Property ElementIndex As Integer
        Public ReadOnly Property LongMonthName As New Dictionary(Of Short, String)
        Public ReadOnly Property LongDayName As New Dictionary(Of Short, String)

        Public Sub New()
            SetStyle(ControlStyles.OptimizedDoubleBuffer Or ControlStyles.ResizeRedraw Or ControlStyles.Selectable, True)
            BackColor = Color.White
        End Sub

        Public Sub BeginInit() Implements System.ComponentModel.ISupportInitialize.BeginInit
        End Sub

        Public Sub EndInit() Implements System.ComponentModel.ISupportInitialize.EndInit
        End Sub

        ''' <summary>A day of the last month that can be shown, as yyyyMMdd.</summary>
        Public Property DateMax As String
            Get
                Return _max.ToString("yyyyMMdd")
            End Get
            Set(ByVal value As String)
                _max = Date.ParseExact(value, "yyyyMMdd", Globalization.CultureInfo.InvariantCulture)
            End Set
        End Property

        ''' <summary>A day of the first month that can be shown, as yyyyMMdd.</summary>
        Public Property DateMin As String
            Get
                Return _min.ToString("yyyyMMdd")
            End Get
            Set(ByVal value As String)
                _min = Date.ParseExact(value, "yyyyMMdd", Globalization.CultureInfo.InvariantCulture)
            End Set
        End Property

        ''' <summary>The selected day; setting it shows its month.</summary>
        Public Property CurrentDate As Date
            Get
                Return _current
            End Get
            Set(ByVal value As Date)
                SetDate(value)
            End Set
        End Property

        Public Property Month As Short
            Get
                Return CShort(_current.Month)
            End Get
            Set(ByVal value As Short)
                SetDate(New Date(_current.Year, value, 1))
            End Set
        End Property

        Public Property Year As Short
            Get
                Return CShort(_current.Year)
            End Get
            Set(ByVal value As Short)
                SetDate(New Date(value, _current.Month, 1))
            End Set
        End Property

        ''' <summary>The state of Element: of the day ElementIndex in the day area, else of the element itself.</summary>
        Private ReadOnly Property Current As ElementState
            Get
                Return State(Element, If(Element = CalObjXLib.ElementConstants.DayArea, ElementIndex, 0))
            End Get
        End Property

        Private Function State(ByVal area As CalObjXLib.ElementConstants, ByVal index As Integer) As ElementState
            Dim key As String = area & ":" & index
            If Not _elements.ContainsKey(key) Then _elements(key) = New ElementState
            Return _elements(key)
        End Function

        Public Property ElementText As String
            Get
                Return Current.Text
            End Get
            Set(ByVal value As String)
                Current.Text = If(value, "")
                Invalidate()
            End Set
        End Property

        Public Property ElementForeColor As Color
            Get
                Return Current.ForeColor
            End Get
            Set(ByVal value As Color)
                Current.ForeColor = value
                Invalidate()
            End Set
        End Property

        Public Property ElementBackColor As Color
            Get
                Return Current.BackColor
            End Get
            Set(ByVal value As Color)
                Current.BackColor = value
                Invalidate()
            End Set
        End Property

        Public Property ElementTextStyle As CalObjXLib.ElementTextStyleConstants
            Get
                Return Current.TextStyle
            End Get
            Set(ByVal value As CalObjXLib.ElementTextStyleConstants)
                Current.TextStyle = value
            End Set
        End Property

        Public Property ElementTextWrap As Boolean
            Get
                Return Current.TextWrap
            End Get
            Set(ByVal value As Boolean)
                Current.TextWrap = value
            End Set
        End Property

        ''' <summary>Selects a day of the months of the date range: ViewChange first when the month or year changes (the day texts of the old month are dropped), then Change.</summary>
        Private Sub SetDate(ByVal value As Date)
            value = value.Date
            If value.Year * 12 + value.Month < _min.Year * 12 + _min.Month Then value = New Date(_min.Year, _min.Month, 1)
            If value.Year * 12 + value.Month > _max.Year * 12 + _max.Month Then value = New Date(_max.Year, _max.Month, Date.DaysInMonth(_max.Year, _max.Month))
            Dim old As Date = _current
            If old = value Then Return
            _current = value
            If old.Month <> value.Month OrElse old.Year <> value.Year Then
                For d As Integer = 1 To 31
                    _elements.Remove(CalObjXLib.ElementConstants.DayArea & ":" & d)
                Next
                RaiseEvent ViewChange(Me, New _DfpCalendarEvents_ViewChangeEvent With {.newMonth = CShort(value.Month), .newYear = CShort(value.Year)})
            End If
            RaiseEvent Change(Me, New _DfpCalendarEvents_ChangeEvent With {.oldDay = CShort(old.Day), .oldMonth = CShort(old.Month), .oldYear = CShort(old.Year),
                              .newDay = CShort(value.Day), .newMonth = CShort(value.Month), .newYear = CShort(value.Year)})
            Invalidate()
        End Sub

        ''' <summary>Height of the month bar and of the day names.</summary>
        Private ReadOnly Property BarHeight As Integer
            Get
                Return Font.Height + 8
            End Get
        End Property

        ''' <summary>The cell of a day of the shown month: six weeks of seven days, Sunday first, under the two bars.</summary>
        Private Function DayCell(ByVal day As Integer) As Rectangle
            Dim place As Integer = CInt(New Date(_current.Year, _current.Month, 1).DayOfWeek) + day - 1
            Dim w As Integer = ClientSize.Width \ 7, h As Integer = (ClientSize.Height - 2 * BarHeight) \ 6
            Return New Rectangle((place Mod 7) * w, 2 * BarHeight + (place \ 7) * h, w, h)
        End Function

        Private Function DayAt(ByVal p As Point) As Integer
            For d As Integer = 1 To Date.DaysInMonth(_current.Year, _current.Month)
                If DayCell(d).Contains(p) Then Return d
            Next
            Return 0
        End Function

        Protected Overrides Sub OnPaint(ByVal e As PaintEventArgs)
            MyBase.OnPaint(e)
            Dim g As Graphics = e.Graphics, bar As Integer = BarHeight, w As Integer = ClientSize.Width
            Dim center As New StringFormat With {.Alignment = StringAlignment.Center, .LineAlignment = StringAlignment.Center}
            Dim toolbar As ElementState = State(CalObjXLib.ElementConstants.Toolbar, 0), names As ElementState = State(CalObjXLib.ElementConstants.DayNameArea, 0)
            Using bold As New Font(Font, FontStyle.Bold), toolFore As New SolidBrush(toolbar.ForeColor), toolBack As New SolidBrush(toolbar.BackColor), nameFore As New SolidBrush(names.ForeColor), nameBack As New SolidBrush(names.BackColor)
                g.FillRectangle(toolBack, 0, 0, w, bar)
                Dim monthName As String = If(LongMonthName.ContainsKey(CShort(_current.Month)), LongMonthName(CShort(_current.Month)), _current.ToString("MMMM"))
                g.DrawString("<", bold, toolFore, New Rectangle(0, 0, bar, bar), center)
                g.DrawString(monthName & " " & _current.Year, bold, toolFore, New Rectangle(bar, 0, w - 2 * bar, bar), center)
                g.DrawString(">", bold, toolFore, New Rectangle(w - bar, 0, bar, bar), center)
                g.FillRectangle(nameBack, 0, bar, w, bar)
                For i As Integer = 0 To 6
                    Dim dayName As String = If(LongDayName.ContainsKey(CShort(i + 1)), LongDayName(CShort(i + 1)), Globalization.CultureInfo.CurrentCulture.DateTimeFormat.DayNames(i))
                    g.DrawString(dayName, Font, nameFore, New Rectangle(i * (w \ 7), bar, w \ 7, bar), center)
                Next
                For d As Integer = 1 To Date.DaysInMonth(_current.Year, _current.Month)
                    Dim cell As Rectangle = DayCell(d)
                    If d = _current.Day Then g.FillRectangle(Brushes.LightSteelBlue, cell)
                    g.DrawRectangle(Pens.LightGray, cell)
                    g.DrawString(CStr(d), If(d = _current.Day, bold, Font), Brushes.Black, cell)
                    Dim text As ElementState = State(CalObjXLib.ElementConstants.DayArea, d)
                    Using fore As New SolidBrush(text.ForeColor)
                        g.DrawString(text.Text, Font, fore, cell)
                    End Using
                Next
            End Using
        End Sub

        ''' <summary>A click on a day selects it, a double click on it raises DblClick; the buttons of the month bar show the previous or next month.</summary>
        Protected Overrides Sub OnMouseDown(ByVal e As MouseEventArgs)
            MyBase.OnMouseDown(e)
            Focus()
            If e.Y < BarHeight Then
                If e.X < BarHeight Then SetDate(_current.AddMonths(-1))
                If e.X >= ClientSize.Width - BarHeight Then SetDate(_current.AddMonths(1))
                Return
            End If
            Dim d As Integer = DayAt(e.Location)
            If d = 0 Then Return
            SetDate(New Date(_current.Year, _current.Month, d))
            If e.Clicks = 2 AndAlso _current.Day = d Then RaiseEvent DblClick(Me, New _DfpCalendarEvents_DblClickEvent With {.currentDay = CShort(_current.Day), .currentMonth = CShort(_current.Month), .currentYear = CShort(_current.Year)})
        End Sub

        Protected Overrides Function IsInputKey(ByVal keyData As Keys) As Boolean
            Return keyData = Keys.Left OrElse keyData = Keys.Right OrElse keyData = Keys.Up OrElse keyData = Keys.Down OrElse MyBase.IsInputKey(keyData)
        End Function

        ''' <summary>The arrow keys move the date by a day or a week.</summary>
        Protected Overrides Sub OnKeyDown(ByVal e As KeyEventArgs)
            MyBase.OnKeyDown(e)
            Select Case e.KeyCode
                Case Keys.Left : SetDate(_current.AddDays(-1))
                Case Keys.Right : SetDate(_current.AddDays(1))
                Case Keys.Up : SetDate(_current.AddDays(-7))
                Case Keys.Down : SetDate(_current.AddDays(7))
            End Select
        End Sub
    End Class
End Namespace
