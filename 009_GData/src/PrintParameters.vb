' Holds the print settings for a medium: media kind, heating, erase and fast-erase times,
' pressure, erase length and a metamorphosis flag, each with a default. GetFromSupportAndCoder
' builds a set in layers. It starts from the coder family's default heating; if the support and
' its type can be found, it then applies the type's media kind and erase length and the most
' specific coder heating the type defines. Any missing link stops the layering and returns what
' has been filled so far.
Option Strict On

Imports GBasic
Imports GDevice

Public Class PrintParameters
    Public ReadOnly Property IsThermoRewrite() As Boolean
        Get
            ' True unless a media kind is set and reports that it is not thermo-rewrite; with no
            ' MediaKind the result is True.
            If Me.MediaKind IsNot Nothing AndAlso Not Me.MediaKind.IsThermoRewrite Then
                Return False
            End If

            Return True
        End Get
    End Property

    Private _mediaKind As MediaKind


    Public Property MediaKind() As MediaKind
        Get
            Return Me._mediaKind
        End Get
        Set(ByVal value As MediaKind)
            Me._mediaKind = value
        End Set
    End Property

    ''' <summary>
    ''' The parameterless constructor leaves these defaults: heating and erase 100, fast erase 0,
    ''' pressure 1, erase length 0, metamorphosis off.
    ''' </summary>
    Private _heatingTime As Integer = 100
    Public Property HeatingTime() As Integer
        Get
            Return Me._heatingTime
        End Get
        Set(ByVal value As Integer)
            Me._heatingTime = value
        End Set
    End Property

    Private _eraseTime As Integer = 100
    Public Property EraseTime() As Integer
        Get
            Return Me._eraseTime
        End Get
        Set(ByVal value As Integer)
            Me._eraseTime = value
        End Set
    End Property

    Private _fastEraseTime As Integer
    Public Property FastEraseTime() As Integer
        Get
            Return Me._fastEraseTime
        End Get
        Set(ByVal value As Integer)
            Me._fastEraseTime = value
        End Set
    End Property

    Private _pressure As Integer = 1
    Public Property Pressure() As Integer
        Get
            Return Me._pressure
        End Get
        Set(ByVal value As Integer)
            Me._pressure = value
        End Set
    End Property

    Private _useMetamorphosis As Boolean = False
    Public Property UseMetamorphosis() As Boolean
        Get
            Return Me._useMetamorphosis
        End Get
        Set(ByVal value As Boolean)
            Me._useMetamorphosis = value
        End Set
    End Property

    Private _eraseLength As Integer = 0
    Public Property EraseLength() As Integer
        Get
            Return Me._eraseLength
        End Get
        Set(ByVal value As Integer)
            Me._eraseLength = value
        End Set
    End Property

    Public Sub New()
    End Sub

    ''' <summary>
    ''' MediaKind is not taken here and stays Nothing, so IsThermoRewrite is True for sets built
    ''' this way.
    ''' </summary>
    Public Sub New(ByVal useMetamorphosis As Boolean, ByVal heatingTime As Integer, ByVal eraseTime As Integer, ByVal fastEraseTime As Integer, ByVal pressure As Integer, ByVal eraseLength As Integer)
        Me._useMetamorphosis = useMetamorphosis
        Me._heatingTime = heatingTime
        Me._eraseTime = eraseTime
        Me._fastEraseTime = fastEraseTime
        Me._pressure = pressure
        Me._eraseLength = eraseLength
    End Sub

    ''' <summary>
    ''' Creates a new parameter set using a coder heating for a given coder and
    '''cash desk.
    ''' </summary>
    ''' <returns>Parameter set.</returns>
    Public Shared Function GetFromSupportAndCoder(ByVal supportCode As GBasic.GCodeAndCompany, ByVal coder As GDevice.CoderFamily, ByVal cashDesk As GBasic.GCodeAndCompany) As PrintParameters
        Dim result As New PrintParameters
        Dim defaultCoderHeating As GCoderHeating = GCoderHeating.GetDefault(coder)
        result.EraseLength = 0
        result.UseMetamorphosis = defaultCoderHeating.UseMetamorphosis
        result.HeatingTime = defaultCoderHeating.PrintStrobe
        result.EraseTime = defaultCoderHeating.EraseStrobe
        result.FastEraseTime = defaultCoderHeating.FastEraseStrobe
        result.Pressure = defaultCoderHeating.Pressure

        ' With no support code, the coder defaults are returned with no media kind.
        If supportCode Is Nothing OrElse String.IsNullOrEmpty(supportCode.Code) Then Return result

        Dim aSupport As New GSupport
        If Not GGlobal.GDI.FindSupport(New GBasic.GBString(supportCode.CompanyCode), New GBasic.GBString(supportCode.Code), aSupport) Then Return result
        ' A support without a type code also keeps the coder defaults.
        If String.IsNullOrEmpty(aSupport.SupportType_Code.Value) Then Return result

        Dim supportType As GSupportType = GSupportType.Find(aSupport.SupportType_CompanyCode.Value, aSupport.SupportType_Code.Value)
        If supportType Is Nothing Then Return result

        ' From here on, the media kind and erase length come from the support type even if no
        ' coder heating is found below.
        result.MediaKind = supportType.Kind
        result.EraseLength = supportType.EraseLength

        ' A heating defined for this cash desk is used first, then the type's heating with no cash
        ' desk; if neither exists, the coder defaults stay. For example, cash desk C with no entry
        ' of its own but a general entry gets the general strobes and pressure.
        Dim heatingCoder As GCoderHeating = supportType.FindCoderHeating(coder, cashDesk)
        If heatingCoder Is Nothing Then
            heatingCoder = supportType.FindCoderHeating(coder, Nothing)
            If heatingCoder Is Nothing Then Return result
        End If

        result.UseMetamorphosis = heatingCoder.UseMetamorphosis
        result.HeatingTime = heatingCoder.PrintStrobe
        result.EraseTime = heatingCoder.EraseStrobe
        result.FastEraseTime = heatingCoder.FastEraseStrobe
        result.Pressure = heatingCoder.Pressure
        Return result
    End Function
End Class
