''' <summary>
''' A family of ticket coders, with the heating settings it accepts (GData CoderHeating rows are
''' kept per family). Stored as its number (ToSQL / FromSQL).
''' </summary>
Public Class CoderFamily
    Private Shared ReadOnly _all As New List(Of CoderFamily)

    Private Shared ReadOnly Thermal As New CoderFamily(0, "Thermal", New Setting(100), New Setting(100), Nothing)
    Private Shared ReadOnly ThermoRewrite As New CoderFamily(1, "ThermoRewrite", New Setting(100), New Setting(100), New Setting(1))

    ''' <summary>One heating setting of a family.</summary>
    Public Class Setting
        Private ReadOnly _default As Integer

        Public Sub New(ByVal defaultValue As Integer)
            _default = defaultValue
        End Sub

        Public ReadOnly Property DefaultValue() As Integer
            Get
                Return _default
            End Get
        End Property
    End Class

    Private ReadOnly _value As Integer
    Private ReadOnly _name As String
    Private ReadOnly _printStrobe As Setting
    Private ReadOnly _eraseStrobe As Setting
    Private ReadOnly _pressure As Setting

    Private Sub New(ByVal value As Integer, ByVal name As String, ByVal printStrobe As Setting, ByVal eraseStrobe As Setting, ByVal pressure As Setting)
        _value = value
        _name = name
        _printStrobe = printStrobe
        _eraseStrobe = eraseStrobe
        _pressure = pressure
        _all.Add(Me)
    End Sub

    Public ReadOnly Property Value() As Integer
        Get
            Return _value
        End Get
    End Property

    Public ReadOnly Property PrintStrobe() As Setting
        Get
            Return _printStrobe
        End Get
    End Property

    Public ReadOnly Property EraseStrobe() As Setting
        Get
            Return _eraseStrobe
        End Get
    End Property

    ''' <summary>Nothing for a family whose head has no pressure setting.</summary>
    Public ReadOnly Property Pressure() As Setting
        Get
            Return _pressure
        End Get
    End Property

    Public Overrides Function ToString() As String
        Return _name
    End Function

    Public Function ToSQL() As String
        Return CStr(_value)
    End Function

    ''' <summary>The family of a stored number; Nothing for Null or a number that names no family.</summary>
    Public Shared Function FromSQL(ByVal value As Object) As CoderFamily
        If value Is Nothing OrElse IsDBNull(value) Then Return Nothing
        For Each family As CoderFamily In _all
            If family._value = CInt(value) Then Return family
        Next
        Return Nothing
    End Function
End Class
