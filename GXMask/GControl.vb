''' <summary>
''' What the suite's entry fields (GMask, GNumeric, GComboBox) share: GEnabled, FontSize, the
''' designers' BeginInit/EndInit, and the back colour and focus handed on to the boxes inside.
''' </summary>
Public MustInherit Class GControl
    Inherits UserControl
    Implements System.ComponentModel.ISupportInitialize

    Public Property GEnabled() As Boolean
        Get
            Return Enabled
        End Get
        Set(ByVal Value As Boolean)
            Enabled = Value
        End Set
    End Property

    Public Property FontSize() As Single
        Get
            Return Font.SizeInPoints
        End Get
        Set(ByVal Value As Single)
            If Value > 0 Then Font = New Font(Font.FontFamily, Value, Font.Style, GraphicsUnit.Point)
        End Set
    End Property

    Protected Overrides Sub OnGotFocus(ByVal e As EventArgs)
        MyBase.OnGotFocus(e)
        SelectNextControl(Nothing, True, True, False, False)
    End Sub

    Protected Overrides Sub OnBackColorChanged(ByVal e As EventArgs)
        MyBase.OnBackColorChanged(e)
        For Each inner As Control In Controls
            inner.BackColor = BackColor
        Next
    End Sub

    Public Sub BeginInit() Implements System.ComponentModel.ISupportInitialize.BeginInit
    End Sub

    Public Sub EndInit() Implements System.ComponentModel.ISupportInitialize.EndInit
    End Sub
End Class
