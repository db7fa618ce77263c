''' <summary>
''' The suite's numeric entry field. It takes digits, the decimal separator and, with Negative, a
''' leading minus sign; a Text that is not such a number is refused. Text is the number as typed
''' (so CDbl reads it); ViewFormat (a Format pattern, e.g. a currency's) is how it is shown while
''' the field has no focus. Change is raised for each change of Text, typed or set.
''' </summary>
Public Class GNumeric
    Inherits GXMask.GControl

    Public Class ChangeEventArgs
        Inherits EventArgs
    End Class

    Public Event Change(ByVal sender As Object, ByVal e As ChangeEventArgs)

    Private WithEvents Box As New TextBox
    Private mvarText As String = ""
    Private mvarViewFormat As String = ""
    Private mvarNegative As Boolean
    Private mvarShowing As Boolean

    Public Sub New()
        Box.Dock = DockStyle.Fill
        Box.TextAlign = HorizontalAlignment.Right
        Controls.Add(Box)
    End Sub

    Public Property ViewFormat() As String
        Get
            Return mvarViewFormat
        End Get
        Set(ByVal Value As String)
            mvarViewFormat = If(Value, "")
            Display()
        End Set
    End Property

    Public Property Negative() As Boolean
        Get
            Return mvarNegative
        End Get
        Set(ByVal Value As Boolean)
            mvarNegative = Value
        End Set
    End Property

    ''' <summary>Set False by every designer; the forms read an empty Text as "no amount" (frmPaymentOrderList), so an empty field stays empty.</summary>
    Public Property GAllowEmpty() As Boolean

    Public Overrides Property Text() As String
        Get
            Return mvarText
        End Get
        Set(ByVal Value As String)
            Value = If(Value, "").Trim()
            If Value <> "" AndAlso Not (IsNumeric(Value) AndAlso (mvarNegative OrElse CDbl(Value) >= 0)) Then Return
            SetText(Value)
            Display()
        End Set
    End Property

    Private Sub SetText(ByVal value As String)
        If value = mvarText Then Return
        mvarText = value
        RaiseEvent Change(Me, New ChangeEventArgs)
    End Sub

    ''' <summary>The number as typed while the field has the focus, else in ViewFormat.</summary>
    Private Sub Display()
        mvarShowing = True
        If Box.Focused OrElse mvarViewFormat = "" OrElse Not IsNumeric(mvarText) Then
            Box.Text = mvarText
        Else
            Box.Text = Format(CDbl(mvarText), mvarViewFormat)
        End If
        mvarShowing = False
    End Sub

    Private Sub Box_KeyPress(ByVal sender As Object, ByVal e As KeyPressEventArgs) Handles Box.KeyPress
        Dim separator As String = Globalization.CultureInfo.CurrentCulture.NumberFormat.NumberDecimalSeparator
        If e.KeyChar = "."c OrElse e.KeyChar = ","c Then e.KeyChar = separator(0)
        If Char.IsControl(e.KeyChar) OrElse Char.IsDigit(e.KeyChar) Then Return
        If e.KeyChar = separator(0) AndAlso Not Box.Text.Contains(separator) Then Return
        If e.KeyChar = "-"c AndAlso mvarNegative AndAlso Box.SelectionStart = 0 AndAlso Not Box.Text.StartsWith("-") Then Return
        e.Handled = True
    End Sub

    Private Sub Box_TextChanged(ByVal sender As Object, ByVal e As EventArgs) Handles Box.TextChanged
        If Not mvarShowing Then SetText(Box.Text)
    End Sub

    Private Sub Box_FocusChanged(ByVal sender As Object, ByVal e As EventArgs) Handles Box.GotFocus, Box.LostFocus
        Display()
    End Sub

End Class
