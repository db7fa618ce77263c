' GSD.MDBTable: the product's error-message resources, written here from their callers
' (012_WelbeLor GDTACommon/Exceptions.vb). A GRes is a numbered message text whose _name markers
' stand for the GParam entries it lists; throwErrorMessageFromCode raises it as a GResException.

Partial Public Module MDBTable

    ''' <summary>Type of a message parameter.</summary>
    Public Enum GType
        Int
        WStr
        Bool
    End Enum

    ''' <summary>A named, typed parameter of a message text (size: the length of a WStr).</summary>
    Public Class GParam

        Private ReadOnly mName As String
        Private ReadOnly mType As GType
        Private ReadOnly mSize As Integer

        Public Sub New(ByVal name As String, ByVal type As GType, Optional ByVal size As Integer = 0)
            mName = name
            mType = type
            mSize = size
        End Sub

        Public ReadOnly Property Name() As String
            Get
                Return mName
            End Get
        End Property

        Public ReadOnly Property Type() As GType
            Get
                Return mType
            End Get
        End Property

        Public ReadOnly Property Size() As Integer
            Get
                Return mSize
            End Get
        End Property

    End Class

    ''' <summary>
    ''' A message by number: its text, the parameters its _name markers stand for, and the
    ''' conversion pairs (parameter index to the parameter its value is converted to).
    ''' </summary>
    Public Class GRes

        Private ReadOnly mCode As Integer
        Private ReadOnly mText As String
        Private ReadOnly mParams As GParam()
        Private ReadOnly mConvPairs As New Dictionary(Of Integer, GParam)

        Public Sub New(ByVal code As Integer, ByVal text As String, ByVal ParamArray params() As GParam)
            mCode = code
            mText = text
            mParams = params
        End Sub

        Public ReadOnly Property Code() As Integer
            Get
                Return mCode
            End Get
        End Property

        Public ReadOnly Property Text() As String
            Get
                Return mText
            End Get
        End Property

        Public ReadOnly Property Params() As GParam()
            Get
                Return mParams
            End Get
        End Property

        Public ReadOnly Property ConvPairs() As Dictionary(Of Integer, GParam)
            Get
                Return mConvPairs
            End Get
        End Property

        ''' <summary>Pairs the parameter at index with the parameter its value is converted to.</summary>
        Public Sub addConvPair(ByVal index As Integer, ByVal param As GParam)
            mConvPairs(index) = param
        End Sub

    End Class

End Module
