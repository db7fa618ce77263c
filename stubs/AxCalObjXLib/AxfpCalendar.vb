' Stand-in for the FarPoint Calendar Objects ActiveX control (fpCalendar, its interop assemblies
' AxCalObjXLib and CalObjXLib), which can't be had here. It is the Windows Forms MonthCalendar with
' the members that 005's frmSendingAD and frmDateTransmission use: the shown month and year, the
' date range, and a text and colours per element (a day of the shown month, the selected cell, the
' bars). A day of the shown month that holds a text is drawn in bold. Change, ViewChange and DblClick
' are raised from the MonthCalendar's own date changes and double clicks.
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
        Inherits MonthCalendar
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
        Private _current As Date = Date.Today

        Public Property OcxState As AxHost.State
        Public Property DisplayFormat As CalObjXLib.FormatConstants
        Public Property Element As CalObjXLib.ElementConstants
        Public Property ElementIndex As Integer
        Public ReadOnly Property LongMonthName As New Dictionary(Of Short, String)
        Public ReadOnly Property LongDayName As New Dictionary(Of Short, String)

        Public Sub New()
            MaxSelectionCount = 1
        End Sub

        Public Sub BeginInit() Implements System.ComponentModel.ISupportInitialize.BeginInit
        End Sub

        Public Sub EndInit() Implements System.ComponentModel.ISupportInitialize.EndInit
        End Sub

        ''' <summary>The latest day shown, as yyyyMMdd.</summary>
        Public Property DateMax As String
            Get
                Return MaxDate.ToString("yyyyMMdd")
            End Get
            Set(ByVal value As String)
                MaxDate = Date.ParseExact(value, "yyyyMMdd", Globalization.CultureInfo.InvariantCulture)
            End Set
        End Property

        ''' <summary>The first day shown, as yyyyMMdd.</summary>
        Public Property DateMin As String
            Get
                Return MinDate.ToString("yyyyMMdd")
            End Get
            Set(ByVal value As String)
                MinDate = Date.ParseExact(value, "yyyyMMdd", Globalization.CultureInfo.InvariantCulture)
            End Set
        End Property

        ''' <summary>The selected day; setting it shows its month.</summary>
        Public Property CurrentDate As Date
            Get
                Return _current
            End Get
            Set(ByVal value As Date)
                SetDate(value.Date)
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

        Private ReadOnly Property Current As ElementState
            Get
                Dim key As String = Element & ":" & ElementIndex
                If Not _elements.ContainsKey(key) Then _elements(key) = New ElementState
                Return _elements(key)
            End Get
        End Property

        Public Property ElementText As String
            Get
                Return Current.Text
            End Get
            Set(ByVal value As String)
                Current.Text = If(value, "")
                ShowDayTexts()
            End Set
        End Property

        Public Property ElementForeColor As Color
            Get
                Return Current.ForeColor
            End Get
            Set(ByVal value As Color)
                Current.ForeColor = value
            End Set
        End Property

        Public Property ElementBackColor As Color
            Get
                Return Current.BackColor
            End Get
            Set(ByVal value As Color)
                Current.BackColor = value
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

        ''' <summary>The days of the shown month that hold a text are bold.</summary>
        Private Sub ShowDayTexts()
            Dim days As New List(Of Date)
            For d As Integer = 1 To Date.DaysInMonth(_current.Year, _current.Month)
                Dim state As ElementState = Nothing
                If _elements.TryGetValue(CalObjXLib.ElementConstants.DayArea & ":" & d, state) AndAlso state.Text.Trim() <> "" Then days.Add(New Date(_current.Year, _current.Month, d))
            Next
            BoldedDates = days.ToArray()
        End Sub

        ''' <summary>Change for every new day, and ViewChange first when the month or year changes (the day texts of the old month are dropped).</summary>
        Protected Overrides Sub OnDateChanged(ByVal drevent As DateRangeEventArgs)
            MyBase.OnDateChanged(drevent)
            Dim old As Date = _current
            _current = drevent.Start.Date
            If old = _current Then Return
            If old.Month <> _current.Month OrElse old.Year <> _current.Year Then
                For d As Integer = 1 To 31
                    _elements.Remove(CalObjXLib.ElementConstants.DayArea & ":" & d)
                Next
                RaiseEvent ViewChange(Me, New _DfpCalendarEvents_ViewChangeEvent With {.newMonth = CShort(_current.Month), .newYear = CShort(_current.Year)})
            End If
            RaiseEvent Change(Me, New _DfpCalendarEvents_ChangeEvent With {.oldDay = CShort(old.Day), .oldMonth = CShort(old.Month), .oldYear = CShort(old.Year),
                              .newDay = CShort(_current.Day), .newMonth = CShort(_current.Month), .newYear = CShort(_current.Year)})
            ShowDayTexts()
        End Sub

        Protected Overrides Sub OnMouseDown(ByVal e As MouseEventArgs)
            MyBase.OnMouseDown(e)
            If e.Clicks = 2 AndAlso HitTest(e.Location).HitArea = HitArea.Date Then OnDoubleClick(EventArgs.Empty)
        End Sub

        Protected Overrides Sub OnDoubleClick(ByVal e As EventArgs)
            MyBase.OnDoubleClick(e)
            RaiseEvent DblClick(Me, New _DfpCalendarEvents_DblClickEvent With {.currentDay = CShort(_current.Day), .currentMonth = CShort(_current.Month), .currentYear = CShort(_current.Year)})
        End Sub
    End Class
End Namespace
