' Stand-in for the Visual Basic 6 compatibility library (Microsoft.VisualBasic.Compatibility.dll),
' which Mono does not ship: the members of VB6.Support that the parts call, each doing what the VB6
' function did, and the list item that carries VB6's ItemData.
Imports System.Globalization
Imports System.Linq
Imports System.Text

Namespace Microsoft.VisualBasic.Compatibility.VB6

    ''' <summary>A list or combo box item with VB6's ItemData; shows its text.</summary>
    Public Class ListBoxItem
        Public ItemString As String
        Public ItemData As Integer

        Public Sub New(ByVal ItemString As String, ByVal ItemData As Integer)
            Me.ItemString = ItemString
            Me.ItemData = ItemData
        End Sub

        Public Overrides Function ToString() As String
            Return ItemString
        End Function
    End Class

    Public Module Support

        ''' <summary>
        ''' VB6's Format: dates with VB6's letters (m is the month, n or m after h the minutes),
        ''' strings with @ and &amp; placeholders (right-aligned, ! aligns left), numbers as
        ''' Visual Basic's Format does.
        ''' </summary>
        Public Function Format(ByVal Expression As Object, Optional ByVal Style As String = "") As String
            If Expression Is Nothing OrElse IsDBNull(Expression) Then Return ""
            If Style Is Nothing OrElse Style = "" Then Return CStr(Expression)
            If TypeOf Expression Is Date Then Return CDate(Expression).ToString(DateStyle(Style), CultureInfo.CurrentCulture)
            If TypeOf Expression Is String AndAlso (Style.Contains("@") OrElse Style.Contains("&")) Then Return FormatString(CStr(Expression), Style)
            ' As VB6's Format, a string that reads as a date (and not as a number) is formatted as that date.
            If TypeOf Expression Is String AndAlso Not IsNumeric(Expression) AndAlso IsDate(Expression) Then Return CDate(Expression).ToString(DateStyle(Style), CultureInfo.CurrentCulture)
            ' As VB6's Format, a string that reads as a number is formatted as that number.
            Return Strings.Format(If(TypeOf Expression Is String AndAlso IsNumeric(Expression), CDbl(Expression), Expression), Style)
        End Function

        Private Function DateStyle(ByVal Style As String) As String
            Select Case Style.ToLowerInvariant()
                Case "general date" : Return "G"
                Case "long date" : Return "D"
                Case "short date" : Return "d"
                Case "long time" : Return "T"
                Case "short time" : Return "HH:mm"
            End Select
            Dim result As New StringBuilder
            Dim afterHour As Boolean = False
            Dim i As Integer = 0
            Do While i < Style.Length
                Dim c As Char = Style(i)
                Dim n As Integer = 1
                Do While i + n < Style.Length AndAlso Char.ToLowerInvariant(Style(i + n)) = Char.ToLowerInvariant(c)
                    n += 1
                Loop
                Dim run As String = Style.Substring(i, n)
                Select Case Char.ToLowerInvariant(c)
                    Case "m"c
                        Dim nextLetter As Integer = i + n
                        Do While nextLetter < Style.Length AndAlso Not Char.IsLetter(Style(nextLetter))
                            nextLetter += 1
                        Loop
                        If n <= 2 AndAlso (afterHour OrElse (nextLetter < Style.Length AndAlso Char.ToLowerInvariant(Style(nextLetter)) = "s"c)) Then
                            result.Append(New String("m"c, n))
                        Else
                            result.Append(New String("M"c, Math.Min(n, 4)))
                        End If
                        afterHour = False
                    Case "n"c : result.Append(New String("m"c, Math.Min(n, 2))) : afterHour = False
                    Case "h"c : result.Append(New String("H"c, Math.Min(n, 2))) : afterHour = True
                    Case "d"c : result.Append(New String("d"c, Math.Min(n, 4)))
                    Case "y"c : result.Append(If(n <= 2, "yy", "yyyy"))
                    Case "s"c : result.Append(New String("s"c, Math.Min(n, 2)))
                    Case "/"c : result.Append("/")
                    Case ":"c : result.Append(":")
                    Case Else
                        If Char.IsLetterOrDigit(c) OrElse c = "'"c OrElse c = """"c OrElse c = "\"c OrElse c = "%"c Then
                            result.Append("'" & run.Replace("'", "") & "'")
                        Else
                            result.Append(run)
                        End If
                End Select
                i += n
            Loop
            Return result.ToString()
        End Function

        Private Function FormatString(ByVal Value As String, ByVal Style As String) As String
            Dim leftToRight As Boolean = Style.StartsWith("!")
            If leftToRight Then Style = Style.Substring(1)
            Dim slots As Integer = Style.Count(Function(c) c = "@"c OrElse c = "&"c)
            ' Characters beyond the placeholders stay whole: before the first (right to left) or after the last.
            Dim filled As String = If(leftToRight, Value.PadRight(slots, ChrW(0)), Value.PadLeft(slots, ChrW(0)))
            Dim excess As Integer = filled.Length - slots
            Dim result As New StringBuilder
            Dim position As Integer = If(leftToRight, 0, excess)
            If Not leftToRight Then result.Append(filled, 0, excess)
            For Each c As Char In Style
                If c = "@"c OrElse c = "&"c Then
                    Dim ch As Char = filled(position)
                    position += 1
                    If ch <> ChrW(0) Then
                        result.Append(ch)
                    ElseIf c = "@"c Then
                        result.Append(" "c)
                    End If
                Else
                    result.Append(c)
                End If
            Next
            If leftToRight Then result.Append(filled, position, filled.Length - position)
            Return result.ToString()
        End Function

        ''' <summary>VB6's Default property: the button becomes (or stops being) its form's default button.</summary>
        Public Sub SetDefault(ByVal Button As Control, ByVal Value As Boolean)
            Dim form As Form = Button.FindForm()
            If form Is Nothing OrElse Not TypeOf Button Is IButtonControl Then Return
            If Value Then
                form.AcceptButton = DirectCast(Button, IButtonControl)
            ElseIf form.AcceptButton Is Button Then
                form.AcceptButton = Nothing
            End If
        End Sub

        ''' <summary>VB6's ItemData(Index) of a list or combo box; 0 for an item that has none.</summary>
        Public Function GetItemData(ByVal List As Control, ByVal Index As Integer) As Integer
            Dim item As ListBoxItem = TryCast(Items(List)(Index), ListBoxItem)
            Return If(item Is Nothing, 0, item.ItemData)
        End Function

        Public Sub SetItemData(ByVal List As Control, ByVal Index As Integer, ByVal ItemData As Integer)
            Dim items As IList = Support.Items(List)
            Dim item As ListBoxItem = TryCast(items(Index), ListBoxItem)
            If item Is Nothing Then
                items(Index) = New ListBoxItem(GetItemString(List, Index), ItemData)
            Else
                item.ItemData = ItemData
            End If
        End Sub

        ''' <summary>VB6's List(Index): the text the list shows for that item.</summary>
        Public Function GetItemString(ByVal List As Control, ByVal Index As Integer) As String
            Return DirectCast(List, ListControl).GetItemText(Items(List)(Index))
        End Function

        Private Function Items(ByVal List As Control) As IList
            If TypeOf List Is ComboBox Then Return DirectCast(List, ComboBox).Items
            Return DirectCast(List, ListBox).Items
        End Function

        ''' <summary>Twips (1/1440 inch) to pixels at the screen's vertical resolution (96 dpi without a screen).</summary>
        Public Function TwipsToPixelsY(ByVal Y As Double) As Double
            Dim dpi As Single = 96
            Try
                Using g As Graphics = Graphics.FromHwnd(IntPtr.Zero)
                    dpi = g.DpiY
                End Using
            Catch ex As Exception
            End Try
            Return Y * dpi / 1440
        End Function

        ''' <summary>The same font, bold or not.</summary>
        Public Function FontChangeBold(ByVal CurrentFont As Font, ByVal Bold As Boolean) As Font
            Return New Font(CurrentFont, If(Bold, CurrentFont.Style Or FontStyle.Bold, CurrentFont.Style And Not FontStyle.Bold))
        End Function
    End Module
End Namespace
