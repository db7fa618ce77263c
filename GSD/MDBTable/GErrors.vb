' GSD.MDBTable: raising a numbered message as an error, written here from its callers in
' 012_WelbeLor (GDTACommon/Exceptions.vb).

Partial Public Module MDBTable

    ''' <summary>Raises msg, with its context, as a GResException.</summary>
    Public Sub throwErrorMessageFromCode(ByVal msg As GRes, ByVal IDBridge As GBridge, ByVal sec As GSDSectionCD, ByVal command As GCmd,
        Optional ByVal fmtLayout As FormatLayout = Nothing)
        Throw New GResException(msg, IDBridge, sec, command, fmtLayout)
    End Sub

    ''' <summary>Raises the message of this number and text, with its context, as a GResException.</summary>
    Public Sub throwErrorMessageFromCode(ByVal code As Integer, ByVal text As String, ByVal IDBridge As GBridge, ByVal sec As GSDSectionCD, ByVal command As GCmd,
        Optional ByVal fmtLayout As FormatLayout = Nothing)
        throwErrorMessageFromCode(New GRes(code, text), IDBridge, sec, command, fmtLayout)
    End Sub

    ''' <summary>
    ''' The error raised by throwErrorMessageFromCode: the message (Nothing when the caller had
    ''' none) with the context it was raised in.
    ''' </summary>
    Public Class GResException
        Inherits Exception

        Private ReadOnly mRes As GRes
        Private ReadOnly mBridge As GBridge
        Private ReadOnly mSection As GSDSectionCD
        Private ReadOnly mCommand As GCmd
        Private ReadOnly mLayout As FormatLayout

        Public Sub New(ByVal res As GRes, ByVal bridge As GBridge, ByVal sec As GSDSectionCD, ByVal command As GCmd, ByVal layout As FormatLayout)
            MyBase.New(If(res Is Nothing, "Undefined error.", res.Code & ": " & res.Text))
            mRes = res
            mBridge = bridge
            mSection = sec
            mCommand = command
            mLayout = layout
        End Sub

        Public ReadOnly Property Res() As GRes
            Get
                Return mRes
            End Get
        End Property

        ''' <summary>The message number, 0 when there is no message.</summary>
        Public ReadOnly Property Code() As Integer
            Get
                Return If(mRes Is Nothing, 0, mRes.Code)
            End Get
        End Property

        Public ReadOnly Property Bridge() As GBridge
            Get
                Return mBridge
            End Get
        End Property

        Public ReadOnly Property Section() As GSDSectionCD
            Get
                Return mSection
            End Get
        End Property

        Public ReadOnly Property Command() As GCmd
            Get
                Return mCommand
            End Get
        End Property

        Public ReadOnly Property Layout() As FormatLayout
            Get
                Return mLayout
            End Get
        End Property

    End Class

End Module
