Imports System.Globalization

''' <summary>
''' A boolean as the database sees it: Access writes True/False (Jet keywords, also read by
''' SQLite), SQL Server writes the bit values 1/0. Reading, any non-zero value or "True" is True.
''' </summary>
Public Class GBBoolean
    Public Property Value As Boolean

    Public Sub New()
    End Sub

    Public Sub New(ByVal Value As Boolean)
        Me.Value = Value
    End Sub

    Public Function VBtoSQL(ByVal BaseType As GDeclaration.EDBDriverType) As String
        Return VBtoSQL(Value, BaseType)
    End Function

    Public Shared Function VBtoSQL(ByVal Value As Boolean, ByVal BaseType As GDeclaration.EDBDriverType) As String
        If BaseType = GDeclaration.EDBDriverType.EDBSQLServer Then Return If(Value, "1", "0")
        Return If(Value, "True", "False")
    End Function

    Public Sub SQLToVB(ByVal Column As Object)
        Value = ConvertFromSQL(Column)
    End Sub

    Public Sub SQLToVB(ByVal Column As Object, ByVal BaseType As GDeclaration.EDBDriverType)
        Value = ConvertFromSQL(Column)
    End Sub

    Public Shared Function ConvertFromSQL(ByVal Column As Object) As Boolean
        Dim v As Object = SQLValue.Of(Column)
        If v Is Nothing Then Return False
        If TypeOf v Is Boolean Then Return CBool(v)
        If TypeOf v Is String Then
            Dim s As String = CStr(v).Trim()
            If s = "" Then Return False
            Dim d As Double
            If Double.TryParse(s, NumberStyles.Any, CultureInfo.InvariantCulture, d) Then Return d <> 0
            Return String.Equals(s, "True", StringComparison.OrdinalIgnoreCase)
        End If
        Return Convert.ToDouble(v, CultureInfo.InvariantCulture) <> 0
    End Function
End Class

''' <summary>A number that may be NULL in the database; VBtoSQL writes it with a dot, or NULL.</summary>
Public Class GBDouble
    Private mvarValue As Double
    Private mvarIsNull As Boolean

    Public Sub New()
    End Sub

    Public Sub New(ByVal Value As Double)
        Me.Value = Value
    End Sub

    Public Property Value() As Double
        Get
            Return mvarValue
        End Get
        Set(ByVal Value As Double)
            mvarValue = Value
            mvarIsNull = False
        End Set
    End Property

    Public Sub SetNull()
        mvarValue = 0
        mvarIsNull = True
    End Sub

    Public Function DoubleIsNull() As Boolean
        Return mvarIsNull
    End Function

    Public Function VBtoSQL() As String
        If mvarIsNull Then Return "NULL"
        Return mvarValue.ToString("R", CultureInfo.InvariantCulture)
    End Function

    Public Sub SQLToVB(ByVal Column As Object)
        Dim v As Object = SQLValue.Of(Column)
        If v Is Nothing Then
            SetNull()
        Else
            Value = Convert.ToDouble(v, CultureInfo.InvariantCulture)
        End If
    End Sub
End Class

''' <summary>An amount of money; a GBDouble under its own name.</summary>
Public Class GBCurrency
    Inherits GBDouble
End Class

''' <summary>A 16-bit number column; NULL reads as 0.</summary>
Public Class GBInteger
    Public Property Value As Integer

    Public ReadOnly Property VBtoSQL() As String
        Get
            Return Value.ToString(CultureInfo.InvariantCulture)
        End Get
    End Property

    Public Sub SQLToVB(ByVal Column As Object)
        Dim v As Object = SQLValue.Of(Column)
        Value = If(v Is Nothing, 0, Convert.ToInt32(v, CultureInfo.InvariantCulture))
    End Sub
End Class

''' <summary>A 32-bit number column that may be NULL.</summary>
Public Class GBLong
    Private mvarValue As Integer
    Private mvarIsNull As Boolean

    Public Property Value() As Integer
        Get
            Return mvarValue
        End Get
        Set(ByVal Value As Integer)
            mvarValue = Value
            mvarIsNull = False
        End Set
    End Property

    Public ReadOnly Property LongIsNull() As Boolean
        Get
            Return mvarIsNull
        End Get
    End Property

    Public ReadOnly Property VBtoSQL() As String
        Get
            If mvarIsNull Then Return "NULL"
            Return mvarValue.ToString(CultureInfo.InvariantCulture)
        End Get
    End Property

    Public Sub SQLToVB(ByVal Column As Object)
        Dim v As Object = SQLValue.Of(Column)
        If v Is Nothing Then
            mvarValue = 0
            mvarIsNull = True
        Else
            Value = Convert.ToInt32(v, CultureInfo.InvariantCulture)
        End If
    End Sub
End Class

''' <summary>An enum value kept as its number in the database.</summary>
Public Class GBEnum
    Inherits GBInteger
End Class
