''' <summary>
''' The medium of a support type (GData SupportType.Kind): what the coder prints or codes on.
''' Stored as its number (ToSQL / FromSQL).
''' </summary>
Public Class MediaKind
    Private Shared ReadOnly _all As New List(Of MediaKind)

    Private Shared ReadOnly Paper As New MediaKind(0, "Paper", True, False)
    Private Shared ReadOnly ThermoRewrite As New MediaKind(1, "ThermoRewrite", False, True)
    Public Shared ReadOnly SwatchGlove As New MediaKind(2, "SwatchGlove", False, False)

    Private ReadOnly _value As Integer
    Private ReadOnly _name As String
    Private ReadOnly _isPaper As Boolean
    Private ReadOnly _isThermoRewrite As Boolean

    Private Sub New(ByVal value As Integer, ByVal name As String, ByVal isPaper As Boolean, ByVal isThermoRewrite As Boolean)
        _value = value
        _name = name
        _isPaper = isPaper
        _isThermoRewrite = isThermoRewrite
        _all.Add(Me)
    End Sub

    Public ReadOnly Property Value() As Integer
        Get
            Return _value
        End Get
    End Property

    ''' <summary>Taken from a continuous-paper path (PrinterSource.IsPrinterSourcePaper).</summary>
    Public ReadOnly Property IsPaper() As Boolean
        Get
            Return _isPaper
        End Get
    End Property

    ''' <summary>A rewritable card: the coder erases it before printing.</summary>
    Public ReadOnly Property IsThermoRewrite() As Boolean
        Get
            Return _isThermoRewrite
        End Get
    End Property

    Public Overrides Function ToString() As String
        Return _name
    End Function

    Public Function ToSQL() As String
        Return CStr(_value)
    End Function

    ''' <summary>The kind of a stored number; Nothing for Null or a number that names no kind.</summary>
    Public Shared Function FromSQL(ByVal value As Object) As MediaKind
        If value Is Nothing OrElse IsDBNull(value) Then Return Nothing
        For Each kind As MediaKind In _all
            If kind._value = CInt(value) Then Return kind
        Next
        Return Nothing
    End Function
End Class
