' Stand-in for the MSComctlLib ActiveX controls ImageCombo and ImageList (MSCOMCTL.OCX) and their
' interop wrappers AxMSComctlLib.AxImageCombo / AxImageList, on Windows Forms controls. The
' ActiveX's saved state (OcxState, in a resx that is not in the repository) is read by nothing.
' ImageCombo is a ComboBox whose items are ComboItems; an item's Image names a picture of the
' ImageList by key and is kept, not drawn. Change is raised whenever the text changes.

Namespace MSComctlLib
    ''' <summary>One item of an ImageCombo: its text, key and the key of its image.</summary>
    Public Class ComboItem
        Private _text As String = ""
        Friend Owner As ComboBox

        Public Key As String = ""
        Public Image As Object

        Public Property Text As String
            Get
                Return _text
            End Get
            Set(value As String)
                _text = If(value, "")
                If Owner IsNot Nothing Then
                    Dim i As Integer = Owner.Items.IndexOf(Me)
                    If i >= 0 Then Owner.Items(i) = Me
                End If
            End Set
        End Property

        ''' <summary>1-based position in the combo, as the ActiveX numbers its items.</summary>
        Public ReadOnly Property Index As Integer
            Get
                Return If(Owner Is Nothing, 0, Owner.Items.IndexOf(Me) + 1)
            End Get
        End Property

        Public Overrides Function ToString() As String
            Return _text
        End Function
    End Class

    ''' <summary>The items of an ImageCombo.</summary>
    Public Class ComboItems
        Private ReadOnly _combo As ComboBox

        Friend Sub New(combo As ComboBox)
            _combo = combo
        End Sub

        ''' <summary>Adds an item at Index (1-based; at the end when missing) and returns it.</summary>
        Public Function Add(Optional Index As Object = Nothing, Optional Key As Object = Nothing, Optional Text As Object = Nothing, Optional Image As Object = Nothing) As ComboItem
            Dim item As New ComboItem With {.Key = If(Key Is Nothing, "", CStr(Key)), .Image = Image, .Owner = _combo}
            item.Text = If(Text Is Nothing, "", CStr(Text))
            If Index Is Nothing Then
                _combo.Items.Add(item)
            Else
                _combo.Items.Insert(CInt(Index) - 1, item)
            End If
            Return item
        End Function

        Public ReadOnly Property Count As Integer
            Get
                Return _combo.Items.Count
            End Get
        End Property

        Public Sub Clear()
            _combo.Items.Clear()
        End Sub
    End Class
End Namespace

Namespace AxMSComctlLib
    ''' <summary>The ImageCombo control.</summary>
    Public Class AxImageCombo
        Inherits ComboBox
        Implements System.ComponentModel.ISupportInitialize

        Public Event Change As EventHandler

        Public ReadOnly Property ComboItems As MSComctlLib.ComboItems

        ''' <summary>The ActiveX's saved state: kept, read by nothing.</summary>
        Public Property OcxState As AxHost.State

        Public Sub New()
            ComboItems = New MSComctlLib.ComboItems(Me)
        End Sub

        Protected Overrides Sub OnTextChanged(e As EventArgs)
            MyBase.OnTextChanged(e)
            RaiseEvent Change(Me, EventArgs.Empty)
        End Sub

        Public Sub BeginInit() Implements System.ComponentModel.ISupportInitialize.BeginInit
        End Sub

        Public Sub EndInit() Implements System.ComponentModel.ISupportInitialize.EndInit
        End Sub
    End Class

    ''' <summary>The ImageList control: a hidden control on the form, holding no picture.</summary>
    Public Class AxImageList
        Inherits Control
        Implements System.ComponentModel.ISupportInitialize

        ''' <summary>The ActiveX's saved state: kept, read by nothing.</summary>
        Public Property OcxState As AxHost.State

        Public Sub New()
            Visible = False
        End Sub

        Public Sub BeginInit() Implements System.ComponentModel.ISupportInitialize.BeginInit
        End Sub

        Public Sub EndInit() Implements System.ComponentModel.ISupportInitialize.EndInit
        End Sub
    End Class
End Namespace
