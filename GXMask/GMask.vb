''' <summary>
''' The suite's masked entry field: a text box with a VB6 MaskEdBox mask ("##/##/####", "99",
''' "AAAAA"; no mask is free text of MaxLength characters). With PromptInclude, Text keeps the
''' prompt characters, so an empty date reads "__/__/____". A mask of digits and date or time
''' separators is a date or time: a complete entry that is no valid date or time (in the current
''' culture) is refused, and the field keeps what it held. UpperLower False turns letters to capitals.
''' Change is raised for each accepted change of Text, typed or set.
''' </summary>
Public Class GMask
    Inherits GControl

    Public Event Change As EventHandler

    Private WithEvents Box As New MaskedTextBox
    Private mvarMask As String = ""
    Private mvarUpperLower As Boolean = True
    Private mvarIsDate As Boolean
    Private mvarAccepted As String = ""
    Private mvarRestoring As Boolean

    Public Sub New()
        Box.Dock = DockStyle.Fill
        Box.BorderStyle = Windows.Forms.BorderStyle.Fixed3D
        Controls.Add(Box)
        mvarAccepted = Box.Text
    End Sub

    ''' <summary>The VB6 mask: # digit, 9 optional digit, ? letter, A/a letter or digit, &amp;/C any character, \ literal.</summary>
    Public Property Mask() As String
        Get
            Return mvarMask
        End Get
        Set(ByVal Value As String)
            mvarMask = If(Value, "")
            mvarIsDate = mvarMask <> "" AndAlso mvarMask.Trim("#"c, "/"c, ":"c) = "" AndAlso mvarMask.IndexOfAny({"/"c, ":"c}) >= 0
            Dim converted As New Text.StringBuilder
            Dim i As Integer = 0
            Do While i < mvarMask.Length
                Dim c As Char = mvarMask(i)
                If c = "\"c AndAlso i + 1 < mvarMask.Length Then
                    converted.Append(c).Append(mvarMask(i + 1))
                    i += 1
                Else
                    converted.Append(If(c = "#"c, "0"c, If(c = "?"c, "L"c, c)))
                End If
                i += 1
            Loop
            mvarRestoring = True
            Box.Mask = converted.ToString()
            mvarRestoring = False
            mvarAccepted = Box.Text
        End Set
    End Property

    Public Property MaxLength() As Integer
        Get
            Return Box.MaxLength
        End Get
        Set(ByVal Value As Integer)
            If Value > 0 Then Box.MaxLength = Value
        End Set
    End Property

    Public Property PromptInclude() As Boolean
        Get
            Return Box.TextMaskFormat = MaskFormat.IncludePromptAndLiterals
        End Get
        Set(ByVal Value As Boolean)
            Box.TextMaskFormat = If(Value, MaskFormat.IncludePromptAndLiterals, MaskFormat.IncludeLiterals)
            mvarAccepted = Box.Text
        End Set
    End Property

    Public Property PasswordChar() As String
        Get
            Return If(Box.PasswordChar = ControlChars.NullChar, "", CStr(Box.PasswordChar))
        End Get
        Set(ByVal Value As String)
            Box.PasswordChar = If(String.IsNullOrEmpty(Value), ControlChars.NullChar, Value(0))
        End Set
    End Property

    ''' <summary>True: letters as typed; False: capitals only.</summary>
    Public Property UpperLower() As Boolean
        Get
            Return mvarUpperLower
        End Get
        Set(ByVal Value As Boolean)
            mvarUpperLower = Value
        End Set
    End Property

    Public Shadows Property BorderStyle() As BorderStyle
        Get
            Return Box.BorderStyle
        End Get
        Set(ByVal Value As BorderStyle)
            Box.BorderStyle = Value
        End Set
    End Property

    Public Property FontBold() As Boolean
        Get
            Return Font.Bold
        End Get
        Set(ByVal Value As Boolean)
            Font = New Font(Font, If(Value, Font.Style Or FontStyle.Bold, Font.Style And Not FontStyle.Bold))
        End Set
    End Property

    Public Overrides Property Text() As String
        Get
            Return Box.Text
        End Get
        Set(ByVal Value As String)
            Value = If(Value, "")
            If Not mvarUpperLower Then Value = Value.ToUpper()
            If mvarIsDate Then
                Dim entry As ComponentModel.MaskedTextProvider = Box.MaskedTextProvider
                If entry.Set(Value) AndAlso entry.MaskCompleted AndAlso Not IsDate(entry.ToDisplayString()) Then Return
            End If
            Box.Text = Value
        End Set
    End Property

    ''' <summary>
    ''' A typed impossible date is put back to the last accepted text, typed small letters to capitals.
    ''' The box takes no new text while it reports a change, so the shown field is mended just after.
    ''' </summary>
    Private Sub Box_TextChanged(ByVal sender As Object, ByVal e As EventArgs) Handles Box.TextChanged
        If mvarRestoring Then Return
        Dim mended As String = If(mvarUpperLower, Box.Text, Box.Text.ToUpper())
        Dim caret As Integer = Box.SelectionStart
        If mvarIsDate AndAlso Box.MaskCompleted AndAlso Not IsDate(Box.Text) Then
            mended = mvarAccepted
            caret = Math.Max(caret - 1, 0)
        End If
        If mended <> Box.Text Then
            If IsHandleCreated Then BeginInvoke(New Action(Sub() Restore(mended, caret))) Else Restore(mended, caret)
            Return
        End If
        Accept()
    End Sub

    Private Sub Restore(ByVal text As String, ByVal caret As Integer)
        mvarRestoring = True
        Box.Text = text
        Box.SelectionStart = Math.Min(caret, Box.Text.Length)
        mvarRestoring = False
        Accept()
    End Sub

    Private Sub Accept()
        If Box.Text = mvarAccepted Then Return
        mvarAccepted = Box.Text
        RaiseEvent Change(Me, EventArgs.Empty)
    End Sub

    Private Sub Box_DoubleClick(ByVal sender As Object, ByVal e As EventArgs) Handles Box.DoubleClick
        OnDoubleClick(e)
    End Sub

End Class
