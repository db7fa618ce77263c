''' <summary>
''' The suite's code field with a look-up button: a code box (a GMask, CodeProportion percent of
''' the width), the label of that code, and a button (ButtonProportion percent) that raises
''' ButtonClick, for the form to open its own list. The labels are the rows of SQL on the DSN
''' (through GBasic's GMDB), CodeField giving each row's code and LabelField its label; they are
''' read when first needed after one of those changed, and the connection stays open until
''' GConnectClose. A code that no row has gets an empty Label. Change is raised for each change of
''' Code, typed or set; DblClick for a double click on the code or the label. With Tabul, the Enter
''' key moves on to the next field.
''' </summary>
Public Class GSelector
    Inherits UserControl
    Implements System.ComponentModel.ISupportInitialize

    ''' <summary>
    ''' ButtonClick only reports the click, and the form that handles it opens its own list. Change
    ''' and DblClick pass on the code box's and the label's own events.
    ''' </summary>
    Public Event ButtonClick As EventHandler
    Public Event Change As EventHandler
    Public Event DblClick As EventHandler

    Private WithEvents CodeBox As New GXMask.GMask
    Private WithEvents LabelBox As New Label
    Private WithEvents Button As New Button
    Private mvarDSN As String = ""
    Private mvarSQL As String = ""
    Private mvarCodeField As String = ""
    Private mvarLabelField As String = ""
    Private mvarCodeVisible As Boolean = True
    Private mvarButtonVisible As Boolean = True
    Private mvarCodeProportion As Double = 20
    Private mvarButtonProportion As Double = 10
    ''' <summary>
    ''' Holds the label of each code, with codes trimmed and compared in any case, so "ab" and "AB "
    ''' find the same row's label.
    ''' </summary>
    Private mvarLabels As New Dictionary(Of String, String)(StringComparer.OrdinalIgnoreCase)
    ''' <summary>
    ''' Set by each of the four query properties and cleared by ShowLabel once it reads the rows, so
    ''' a change of several properties in a row causes only one query.
    ''' </summary>
    Private mvarStale As Boolean
    Private mvarDB As GBasic.GMDB
    ''' <summary>
    ''' The DSN that mvarDB was opened on. A change of SQL or a field reuses the open connection,
    ''' and only a new DSN makes a new one.
    ''' </summary>
    Private mvarDBDsn As String

    Public Sub New()
        LabelBox.TextAlign = ContentAlignment.MiddleLeft
        LabelBox.AutoEllipsis = True
        Button.Text = "..."
        Controls.AddRange(New Control() {CodeBox, LabelBox, Button})
        LayoutParts()
    End Sub

    Public Property DSN() As String
        Get
            Return mvarDSN
        End Get
        Set(ByVal Value As String)
            mvarDSN = If(Value, "")
            mvarStale = True
        End Set
    End Property

    Public Property SQL() As String
        Get
            Return mvarSQL
        End Get
        Set(ByVal Value As String)
            mvarSQL = If(Value, "")
            mvarStale = True
        End Set
    End Property

    Public Property CodeField() As String
        Get
            Return mvarCodeField
        End Get
        Set(ByVal Value As String)
            mvarCodeField = If(Value, "")
            mvarStale = True
        End Set
    End Property

    Public Property LabelField() As String
        Get
            Return mvarLabelField
        End Get
        Set(ByVal Value As String)
            mvarLabelField = If(Value, "")
            mvarStale = True
        End Set
    End Property

    ''' <summary>
    ''' The code box is read trimmed, so a code typed with spaces still matches the trimmed keys of
    ''' mvarLabels.
    ''' </summary>
    Public Property Code() As String
        Get
            Return CodeBox.Text.Trim()
        End Get
        Set(ByVal Value As String)
            CodeBox.Text = If(Value, "")
        End Set
    End Property

    ''' <summary>
    ''' Reading Label may run the query first, because ShowLabel reloads the rows when they are
    ''' stale.
    ''' </summary>
    Public ReadOnly Property Label() As String
        Get
            ShowLabel()
            Return LabelBox.Text
        End Get
    End Property

    Public Sub GConnectClose()
        If mvarDB IsNot Nothing Then mvarDB.Dispose()
        mvarDB = Nothing
    End Sub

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

    Public Property CodeUpperLower() As Boolean
        Get
            Return CodeBox.UpperLower
        End Get
        Set(ByVal Value As Boolean)
            CodeBox.UpperLower = Value
        End Set
    End Property

    Public Property CodeVisible() As Boolean
        Get
            Return mvarCodeVisible
        End Get
        Set(ByVal Value As Boolean)
            mvarCodeVisible = Value
            LayoutParts()
        End Set
    End Property

    ''' <summary>The percent of the width that the code box takes.</summary>
    Public Property CodeProportion() As Double
        Get
            Return mvarCodeProportion
        End Get
        Set(ByVal Value As Double)
            mvarCodeProportion = Value
            LayoutParts()
        End Set
    End Property

    Public Property ButtonCaption() As String
        Get
            Return Button.Text
        End Get
        Set(ByVal Value As String)
            Button.Text = Value
        End Set
    End Property

    Public Property ButtonEnabled() As Boolean
        Get
            Return Button.Enabled
        End Get
        Set(ByVal Value As Boolean)
            Button.Enabled = Value
        End Set
    End Property

    Public Property ButtonFont() As Font
        Get
            Return Button.Font
        End Get
        Set(ByVal Value As Font)
            Button.Font = Value
        End Set
    End Property

    Public Property ButtonPicture() As Image
        Get
            Return Button.Image
        End Get
        Set(ByVal Value As Image)
            Button.Image = Value
        End Set
    End Property

    Public Property ButtonVisible() As Boolean
        Get
            Return mvarButtonVisible
        End Get
        Set(ByVal Value As Boolean)
            mvarButtonVisible = Value
            LayoutParts()
        End Set
    End Property

    ''' <summary>The percent of the width that the button takes.</summary>
    Public Property ButtonProportion() As Double
        Get
            Return mvarButtonProportion
        End Get
        Set(ByVal Value As Double)
            mvarButtonProportion = Value
            LayoutParts()
        End Set
    End Property

    Public Property Tabul() As Boolean

    ''' <summary>Reads the rows when they are stale, then shows the label of the code.</summary>
    Private Sub ShowLabel()
        ' The rows are read only when something changed and all four of DSN, SQL, CodeField and
        ' LabelField are set. Until then, the label shown comes from whatever rows were read
        ' before.
        If mvarStale AndAlso mvarDSN <> "" AndAlso mvarSQL <> "" AndAlso mvarCodeField <> "" AndAlso mvarLabelField <> "" Then
            ' The flag is cleared before the query runs. If Init or the query fails, the list
            ' stays empty and is not read again until one of the four properties is set.
            mvarStale = False
            mvarLabels.Clear()
            If mvarDB Is Nothing OrElse mvarDBDsn <> mvarDSN Then
                GConnectClose()
                mvarDB = New GBasic.GMDB
                mvarDBDsn = mvarDSN
                ' When Init fails, mvarDB is left as Nothing, so the query below is skipped and
                ' every code gets an empty label.
                If Not mvarDB.Init(mvarDSN) Then GConnectClose()
            End If
            Dim rows As GBasic.GMDBResultSet = Nothing
            Dim count As Integer
            If mvarDB IsNot Nothing AndAlso mvarDB.ExecuteQueryWithResult(mvarSQL, rows, count) Then
                Do While Not rows.EOF
                    Dim key As String = GBasic.GBString.ConvertFromSQL(rows.rdoColumns(mvarCodeField).Value).Trim()
                    ' When two rows share a code (in any case, after trimming), the first row's
                    ' label is kept and the later ones are passed over, because Add would refuse a
                    ' key that is already there.
                    If Not mvarLabels.ContainsKey(key) Then mvarLabels.Add(key, GBasic.GBString.ConvertFromSQL(rows.rdoColumns(mvarLabelField).Value))
                    rows.MoveNext()
                Loop
                rows.Close()
            End If
        End If
        Dim found As String = Nothing
        ' A code with no row, and an empty code, both show an empty label.
        LabelBox.Text = If(mvarLabels.TryGetValue(Code, found), found, "")
    End Sub

    ''' <summary>
    ''' The label is brought up to date before Change is raised, so a handler that reads Label
    ''' already sees the new code's label.
    ''' </summary>
    Private Sub CodeBox_Change(ByVal sender As Object, ByVal e As EventArgs) Handles CodeBox.Change
        ShowLabel()
        RaiseEvent Change(Me, EventArgs.Empty)
    End Sub

    Private Sub Button_Click(ByVal sender As Object, ByVal e As EventArgs) Handles Button.Click
        RaiseEvent ButtonClick(Me, EventArgs.Empty)
    End Sub

    Private Sub Part_DoubleClick(ByVal sender As Object, ByVal e As EventArgs) Handles CodeBox.DoubleClick, LabelBox.DoubleClick
        RaiseEvent DblClick(Me, EventArgs.Empty)
    End Sub

    Protected Overrides Function ProcessDialogKey(ByVal keyData As Keys) As Boolean
        ' Enter moves the focus to the next tab stop, wrapping round the parent, and the key is
        ' taken as handled when the focus moves. Without Tabul or a parent, Enter is handled as
        ' usual.
        If Tabul AndAlso keyData = Keys.Enter AndAlso Parent IsNot Nothing Then Return Parent.SelectNextControl(Me, True, True, True, True)
        Return MyBase.ProcessDialogKey(keyData)
    End Function

    ''' <summary>
    ''' The code box sits at the left and the button at the right, each taking its percent of the
    ''' width. The label fills what is left, with 2 pixels of gap on each side. For example, a width
    ''' of 300 at 20 and 10 percent gives a code box of 60 and a button of 30, and the label starts
    ''' at 62 with a width of 206.
    ''' </summary>
    Private Sub LayoutParts()
        Dim codeWidth As Integer = If(mvarCodeVisible, CInt(Width * mvarCodeProportion / 100), 0)
        Dim buttonWidth As Integer = If(mvarButtonVisible, CInt(Width * mvarButtonProportion / 100), 0)
        CodeBox.Visible = mvarCodeVisible
        Button.Visible = mvarButtonVisible
        CodeBox.SetBounds(0, 0, codeWidth, Height)
        Button.SetBounds(Width - buttonWidth, 0, buttonWidth, Height)
        ' The width is held at 0 or more, so that a narrow control or large percents never give
        ' the label a negative size.
        LabelBox.SetBounds(codeWidth + 2, 0, Math.Max(Width - codeWidth - buttonWidth - 4, 0), Height)
    End Sub

    Protected Overrides Sub OnResize(ByVal e As EventArgs)
        MyBase.OnResize(e)
        LayoutParts()
    End Sub

    Protected Overrides Sub OnHandleCreated(ByVal e As EventArgs)
        MyBase.OnHandleCreated(e)
        ' A code set before the query properties gets no label while the rows can't yet be read.
        ' Showing the label again here fills it in once the designer has set everything.
        ShowLabel()
    End Sub

    Protected Overrides Sub OnBackColorChanged(ByVal e As EventArgs)
        MyBase.OnBackColorChanged(e)
        ' Only the code box is given the new colour.
        CodeBox.BackColor = BackColor
    End Sub

    Protected Overrides Sub Dispose(ByVal disposing As Boolean)
        ' The connection is closed only on an explicit Dispose, not on finalization.
        If disposing Then GConnectClose()
        MyBase.Dispose(disposing)
    End Sub

    ''' <summary>
    ''' BeginInit and EndInit are there so the designer can call them; nothing is deferred between
    ''' them.
    ''' </summary>
    Public Sub BeginInit() Implements System.ComponentModel.ISupportInitialize.BeginInit
    End Sub

    Public Sub EndInit() Implements System.ComponentModel.ISupportInitialize.EndInit
    End Sub
End Class
