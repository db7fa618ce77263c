''' <summary>
''' The suite's choice field: a code box (a GMask, shown when VisibleText, TextProportion of the
''' width) beside a drop-down list of labels. Its items are a GItemList (code, suffix = company,
''' label). Choosing a label puts its code in the code box; typing a code chooses its item. Text is
''' the code box. Change is raised once for each change of choice or code, chosen, typed or set.
''' With Tabul, the Enter key moves on to the next field.
''' </summary>
Public Class GComboBox
    Inherits GXMask.GControl

    Public Event Change As EventHandler

    Private WithEvents CodeBox As New GXMask.GMask
    Private WithEvents List As New ComboBox
    Private mvarItems As New List(Of GBasic.GItem)
    Private mvarTextProportion As Double = 0.25
    Private mvarVisibleText As Boolean = True
    Private mvarSyncing As Boolean

    Public Sub New()
        List.DropDownStyle = ComboBoxStyle.DropDownList
        CodeBox.UpperLower = True
        Controls.Add(CodeBox)
        Controls.Add(List)
        Height = List.Height
        LayoutParts()
    End Sub

    ''' <summary>The items, kept as they are given; the selection stays on the same code and suffix where the new list has it.</summary>
    Public Sub SetItemList(ByVal ItemList As GBasic.GItemList)
        Dim code As String = GetSelectedCode(), suffix As String = GetSelectedSuffix(), selected As Boolean = List.SelectedIndex >= 0
        mvarSyncing = True
        mvarItems = If(ItemList Is Nothing, New List(Of GBasic.GItem), ItemList.ToList())
        List.Items.Clear()
        For Each item As GBasic.GItem In mvarItems
            List.Items.Add(item.Label)
        Next
        List.SelectedIndex = If(selected, FindIndex(code, suffix), -1)
        CodeBox.Text = If(List.SelectedIndex >= 0, code, "")
        mvarSyncing = False
    End Sub

    Public Function GetSelectedCode() As String
        Dim item As GBasic.GItem = TryCast(SelectedItem, GBasic.GItem)
        Return If(item Is Nothing, "", item.Code)
    End Function

    Public Function GetSelectedSuffix() As String
        Dim item As GBasic.GItem = TryCast(SelectedItem, GBasic.GItem)
        Return If(item Is Nothing, "", item.Suffix)
    End Function

    ''' <summary>Chooses the first item of that code (in any case); none when the list has no such code.</summary>
    Public Sub SelectItemByCode(ByVal Code As String)
        EnsureItems()
        SelectedIndex = FindIndex(Code, Nothing)
    End Sub

    Public Sub SelectItemByCodeAndSuffix(ByVal Code As String, ByVal Suffix As String)
        EnsureItems()
        SelectedIndex = FindIndex(Code, Suffix)
    End Sub

    Public Property SelectedIndex() As Integer
        Get
            EnsureItems()
            Return List.SelectedIndex
        End Get
        Set(ByVal Value As Integer)
            EnsureItems()
            If Value < -1 OrElse Value >= mvarItems.Count Then Value = -1
            If Value = List.SelectedIndex Then
                If Value = -1 AndAlso CodeBox.Text <> "" Then CodeBox.Text = ""
                Return
            End If
            List.SelectedIndex = Value
        End Set
    End Property

    ''' <summary>The chosen GItem, or Nothing.</summary>
    Public Property SelectedItem() As Object
        Get
            Dim index As Integer = SelectedIndex
            Return If(index >= 0, mvarItems(index), Nothing)
        End Get
        Set(ByVal Value As Object)
            SelectedIndex = mvarItems.IndexOf(TryCast(Value, GBasic.GItem))
        End Set
    End Property

    ''' <summary>The chosen item's code; setting it chooses the item of that code (for the combos filled from a query or a message domain).</summary>
    Public Property BoundText() As String
        Get
            Return GetSelectedCode()
        End Get
        Set(ByVal Value As String)
            SelectItemByCode(If(Value, ""))
        End Set
    End Property

    Public Overrides Property Text() As String
        Get
            Return CodeBox.Text
        End Get
        Set(ByVal Value As String)
            CodeBox.Text = Value
        End Set
    End Property

    Public Property Mask() As String
        Get
            Return CodeBox.Mask
        End Get
        Set(ByVal Value As String)
            CodeBox.Mask = Value
        End Set
    End Property

    Public Property MaxLength() As Integer
        Get
            Return CodeBox.MaxLength
        End Get
        Set(ByVal Value As Integer)
            CodeBox.MaxLength = Value
        End Set
    End Property

    Public Property UpperLower() As Boolean
        Get
            Return CodeBox.UpperLower
        End Get
        Set(ByVal Value As Boolean)
            CodeBox.UpperLower = Value
        End Set
    End Property

    Public Property Tabul() As Boolean

    ''' <summary>The share of the width (0 to 1) that the code box takes when it is shown.</summary>
    Public Property TextProportion() As Double
        Get
            Return mvarTextProportion
        End Get
        Set(ByVal Value As Double)
            mvarTextProportion = Math.Max(0, Math.Min(1, Value))
            LayoutParts()
        End Set
    End Property

    Public Property VisibleText() As Boolean
        Get
            Return mvarVisibleText
        End Get
        Set(ByVal Value As Boolean)
            mvarVisibleText = Value
            LayoutParts()
        End Set
    End Property

    ''' <summary>Where a kind of combo fills its items on demand (from a query, a message domain), it does so here.</summary>
    Protected Overridable Sub EnsureItems()
    End Sub

    Private Function FindIndex(ByVal code As String, ByVal suffix As String) As Integer
        Return mvarItems.FindIndex(Function(item) String.Equals(item.Code, code, StringComparison.OrdinalIgnoreCase) AndAlso (suffix Is Nothing OrElse String.Equals(item.Suffix, suffix, StringComparison.OrdinalIgnoreCase)))
    End Function

    Private Sub List_SelectedIndexChanged(ByVal sender As Object, ByVal e As EventArgs) Handles List.SelectedIndexChanged
        If mvarSyncing Then Return
        mvarSyncing = True
        CodeBox.Text = GetSelectedCode()
        mvarSyncing = False
        RaiseEvent Change(Me, EventArgs.Empty)
    End Sub

    Private Sub CodeBox_Change(ByVal sender As Object, ByVal e As EventArgs) Handles CodeBox.Change
        If mvarSyncing Then Return
        EnsureItems()
        mvarSyncing = True
        List.SelectedIndex = FindIndex(CodeBox.Text.Trim(), Nothing)
        mvarSyncing = False
        RaiseEvent Change(Me, EventArgs.Empty)
    End Sub

    Private Sub List_DropDown(ByVal sender As Object, ByVal e As EventArgs) Handles List.DropDown
        EnsureItems()
    End Sub

    Protected Overrides Function ProcessDialogKey(ByVal keyData As Keys) As Boolean
        If Tabul AndAlso keyData = Keys.Enter AndAlso Parent IsNot Nothing Then Return Parent.SelectNextControl(Me, True, True, True, True)
        Return MyBase.ProcessDialogKey(keyData)
    End Function

    Private Sub LayoutParts()
        Dim codeWidth As Integer = If(mvarVisibleText, CInt(Width * mvarTextProportion), 0)
        CodeBox.Visible = mvarVisibleText
        CodeBox.SetBounds(0, 0, codeWidth, List.Height)
        List.SetBounds(codeWidth, 0, Math.Max(Width - codeWidth, 0), List.Height)
    End Sub

    Protected Overrides Sub OnResize(ByVal e As EventArgs)
        MyBase.OnResize(e)
        LayoutParts()
    End Sub

    Protected Overrides Sub OnEnter(ByVal e As EventArgs)
        EnsureItems()
        MyBase.OnEnter(e)
    End Sub

End Class
