' Represents one transaction with an id, date, status, validated flag and release count, plus
' venue, area, gate and checkpoint sub-objects, and converts it to and from a Transaction element.
' The five scalar attributes are always written, with a nonzero id, and must all be present when
' parsing. The four sub-objects are optional children parsed into the instances New creates.
' CurrentValue and UsedValue only come in: parsing sets them from attributes, and serialising
' never writes them.
Option Strict Off
Option Explicit On

Imports GBasic
Public Class GTransaction

    Const NodeName As String = "Transaction"
    Const AttrNameTransactionId As String = "TransactionId"
    Const AttrNameDate As String = "Date"
    Const AttrNameStatus As String = "Status"
    Const AttrNameValidated As String = "Validated"
    Const AttrNameReleases As String = "Releases"
    Const NodeNameVenue As String = "Venue"
    Const NodeNameArea As String = "Area"
    Const NodeNameGate As String = "Gate"
    Const NodeNameCheckpoint As String = "Checkpoint"
    Const AttrNameCurrentValue As String = "CurrentValue"
    Const AttrNameUsedValue As String = "UsedValue"

    ''' <summary>
    ''' An id of 0 stops ConvertToXMLNode from serialising the transaction at all.
    ''' </summary>
    Dim mvarTransactionId As Integer
    Dim mvarDate As GBDate
    Dim mvarStatus As GGlobal.EACHS2TransactionStatus
    Dim mvarValidated As Boolean
    Dim mvarReleases As Integer

    Dim mvarVenue As GVenue
    Dim mvarArea As GArea
    Dim mvarGate As GGate
    Dim mvarCheckpoint As GCheckPoint

    ''' <summary>
    ''' Read-only from outside; they stay 0 until ConvertFromXMLNode runs, which sets each to its
    ''' attribute value or to -1 when the attribute is missing.
    ''' </summary>
    Dim mvarCurrentValue As Integer
    Dim mvarUsedValue As Integer

    Public Property TransactionId() As Integer
        Get
            TransactionId = mvarTransactionId
        End Get
        Set(ByVal Value As Integer)
            mvarTransactionId = Value
        End Set
    End Property

    Public Property DDate() As GBDate
        Get
            DDate = mvarDate
        End Get
        Set(ByVal Value As GBDate)
            mvarDate = Value
        End Set
    End Property

    Public Property Status() As GGlobal.EACHS2TransactionStatus
        Get
            Status = mvarStatus
        End Get
        Set(ByVal Value As GGlobal.EACHS2TransactionStatus)
            mvarStatus = Value
        End Set
    End Property

    Public Property Validated() As Boolean
        Get
            Validated = mvarValidated
        End Get
        Set(ByVal Value As Boolean)
            mvarValidated = Value
        End Set
    End Property

    Public Property Releases() As Integer
        Get
            Releases = mvarReleases
        End Get
        Set(ByVal Value As Integer)
            mvarReleases = Value
        End Set
    End Property

    Public Property Venue() As GVenue
        Get
            Venue = mvarVenue
        End Get
        Set(ByVal Value As GVenue)
            mvarVenue = Value
        End Set
    End Property

    Public Property Area() As GArea
        Get
            Area = mvarArea
        End Get
        Set(ByVal Value As GArea)
            mvarArea = Value
        End Set
    End Property

    Public Property Gate() As GGate
        Get
            Gate = mvarGate
        End Get
        Set(ByVal Value As GGate)
            mvarGate = Value
        End Set
    End Property

    Public Property Checkpoint() As GCheckPoint
        Get
            Checkpoint = mvarCheckpoint
        End Get
        Set(ByVal Value As GCheckPoint)
            mvarCheckpoint = Value
        End Set
    End Property

    Public ReadOnly Property CurrentValue() As Integer
        Get
            CurrentValue = mvarCurrentValue
        End Get
    End Property

    Public ReadOnly Property UsedValue() As Integer
        Get
            UsedValue = mvarUsedValue
        End Get
    End Property

    ''' <summary>
    ''' Writes attributes in the order id, date, status, validated, releases, then the venue, area,
    ''' gate and checkpoint children. A sub-object that yields Nothing is simply omitted. Returns
    ''' Nothing on any failure, including an id of 0.
    ''' </summary>
    Public Function ConvertToXMLNode() As GBXMLNode
        Dim Res As Boolean
        Dim XMLTransaction As GBXMLNode
        Dim XMLAttribute As GBXMLNode
        Dim XMLNode As GBXMLNode

        XMLTransaction = New GBXMLNode
        XMLTransaction.Name = NodeName

        Res = (TransactionId <> 0)
        If Res Then
            XMLAttribute = New GBXMLNode
            XMLAttribute.Name = AttrNameTransactionId
            XMLAttribute.Value = TransactionId
            Res = XMLTransaction.AddAttribute(XMLAttribute)
        End If

        If Res Then
            XMLAttribute = New GBXMLNode
            XMLAttribute.Name = AttrNameDate
            XMLAttribute.Value = DDate.ConvertToISO8601DateTime()
            Res = XMLTransaction.AddAttribute(XMLAttribute)
        End If

        If Res Then
            XMLAttribute = New GBXMLNode
            XMLAttribute.Name = AttrNameStatus
            ' Status goes out as its numeric enum value, for example a member with value 2 is
            ' written as "2", and is read back with Int32.TryParse.
            XMLAttribute.Value = CInt(Status).ToString
            Res = XMLTransaction.AddAttribute(XMLAttribute)
        End If

        If Res Then
            XMLAttribute = New GBXMLNode
            XMLAttribute.Name = AttrNameValidated
            ' Booleans are coded as "1" and "0"; on parsing, only "1" counts as true.
            XMLAttribute.Value = IIf(Validated, "1", "0")
            Res = XMLTransaction.AddAttribute(XMLAttribute)
        End If

        If Res Then
            XMLAttribute = New GBXMLNode
            XMLAttribute.Name = AttrNameReleases
            XMLAttribute.Value = Releases.ToString
            Res = XMLTransaction.AddAttribute(XMLAttribute)
        End If

        If Res Then
            XMLNode = Venue.ConvertToXMLNode
            If Not XMLNode Is Nothing Then
                Res = XMLTransaction.AddChild(XMLNode)
            End If
        End If

        If Res Then
            XMLNode = Area.ConvertToXMLNode
            If Not XMLNode Is Nothing Then
                Res = XMLTransaction.AddChild(XMLNode)
            End If
        End If

        If Res Then
            XMLNode = Gate.ConvertToXMLNode
            If Not XMLNode Is Nothing Then
                Res = XMLTransaction.AddChild(XMLNode)
            End If
        End If

        If Res Then
            XMLNode = Checkpoint.ConvertToXMLNode()
            If Not XMLNode Is Nothing Then
                Res = XMLTransaction.AddChild(XMLNode)
            End If
        End If

        If Not Res Then
            XMLTransaction = Nothing
        End If

        ConvertToXMLNode = XMLTransaction
    End Function

    ''' <summary>
    ''' Requires a node named Transaction with TransactionId, Date, Status, Validated and Releases
    ''' attributes. The four sub-object children are optional and are parsed into the existing
    ''' Venue, Area, Gate and Checkpoint objects, so those must not be Nothing. Returns False at the
    ''' first missing or unparsable required value, keeping whatever was set before it.
    ''' </summary>
    Public Function ConvertFromXMLNode(ByRef XMLTransaction As GBXMLNode) As Boolean
        Dim Res As Boolean
        Dim GBXXMLAttribute As GBXMLNode
        Dim GBXXMLNode As GBXMLNode
        Dim TempInt As Integer

        Res = Not (XMLTransaction Is Nothing)
        If Res Then
            Res = (XMLTransaction.Name = NodeName)
        End If

        If Res Then
            ' CurrentValue and UsedValue are read before any required attribute is checked and
            ' default to -1 when absent. CInt throws InvalidCastException on non-numeric text
            ' rather than failing the parse.
            GBXXMLAttribute = XMLTransaction.GetAttribute(AttrNameCurrentValue)
            If Not GBXXMLAttribute Is Nothing Then
                mvarCurrentValue = CInt(GBXXMLAttribute.Value)
            Else
                mvarCurrentValue = -1
            End If

            GBXXMLAttribute = XMLTransaction.GetAttribute(AttrNameUsedValue)
            If Not GBXXMLAttribute Is Nothing Then
                mvarUsedValue = CInt(GBXXMLAttribute.Value)
            Else
                mvarUsedValue = -1
            End If

        End If

        If Res Then
            ' Each required attribute is found by rescanning the attribute cursor from the start;
            ' running off the end means the attribute is missing.
            GBXXMLAttribute = XMLTransaction.GetFirstAttribute
            Do While Not GBXXMLAttribute Is Nothing
                If GBXXMLAttribute.Name = AttrNameTransactionId Then Exit Do
                GBXXMLAttribute = XMLTransaction.GetNextAttribute
            Loop

            Res = Not (GBXXMLAttribute Is Nothing)
            If Res Then
                ' The attribute text is converted to Integer implicitly under Option Strict Off,
                ' so non-numeric text raises an exception here instead of setting Res to False.
                TransactionId = GBXXMLAttribute.Value
            End If
        End If

        If Res Then
            GBXXMLAttribute = XMLTransaction.GetFirstAttribute
            Do While Not GBXXMLAttribute Is Nothing
                If GBXXMLAttribute.Name = AttrNameDate Then Exit Do
                GBXXMLAttribute = XMLTransaction.GetNextAttribute
            Loop

            Res = Not (GBXXMLAttribute Is Nothing)
            If Res Then
                Res = DDate.ConvertFromISO8601DateTime(GBXXMLAttribute.Value)
            End If
        End If

        If Res Then
            GBXXMLAttribute = XMLTransaction.GetFirstAttribute
            Do While Not GBXXMLAttribute Is Nothing
                If GBXXMLAttribute.Name = AttrNameStatus Then Exit Do
                GBXXMLAttribute = XMLTransaction.GetNextAttribute
            Loop

            Res = Not (GBXXMLAttribute Is Nothing)
            If Res Then Res = Int32.TryParse(GBXXMLAttribute.Value, TempInt)
            If Res Then
                ' Any integer is accepted and assigned to the enum without checking that it names
                ' a defined status.
                Status = TempInt
            End If
        End If

        If Res Then
            GBXXMLAttribute = XMLTransaction.GetFirstAttribute
            Do While Not GBXXMLAttribute Is Nothing
                If GBXXMLAttribute.Name = AttrNameValidated Then Exit Do
                GBXXMLAttribute = XMLTransaction.GetNextAttribute
            Loop

            Res = Not (GBXXMLAttribute Is Nothing)
            If Res Then
                Validated = (GBXXMLAttribute.Value = "1")
            End If
        End If

        If Res Then
            GBXXMLAttribute = XMLTransaction.GetFirstAttribute
            Do While Not GBXXMLAttribute Is Nothing
                If GBXXMLAttribute.Name = AttrNameReleases Then Exit Do
                GBXXMLAttribute = XMLTransaction.GetNextAttribute
            Loop

            If Not GBXXMLAttribute Is Nothing Then
                ' Releases is a property passed ByRef, so VB writes the parsed value back through
                ' the setter after the call. On failure TryParse yields 0, so Releases becomes 0
                ' and the parse returns False.
                Res = Int32.TryParse(GBXXMLAttribute.Value, Releases)
            Else
                Res = False
            End If
        End If

        If Res Then
            GBXXMLNode = XMLTransaction.GetChildFromName(NodeNameVenue)
            If Not GBXXMLNode Is Nothing Then
                Res = Venue.ConvertFromXMLNode(GBXXMLNode)
            End If
        End If

        If Res Then
            GBXXMLNode = XMLTransaction.GetChildFromName(NodeNameArea)
            If Not GBXXMLNode Is Nothing Then
                Res = Area.ConvertFromXMLNode(GBXXMLNode)
            End If
        End If


        If Res Then
            GBXXMLNode = XMLTransaction.GetChildFromName(NodeNameGate)
            If Not GBXXMLNode Is Nothing Then
                Res = Gate.ConvertFromXMLNode(GBXXMLNode)
            End If
        End If

        If Res Then
            GBXXMLNode = XMLTransaction.GetChildFromName(NodeNameCheckpoint)
            If Not GBXXMLNode Is Nothing Then
                Res = Checkpoint.ConvertFromXMLNode(GBXXMLNode)
            End If
        End If

        ConvertFromXMLNode = Res
    End Function

    ''' <summary>
    ''' New runs this, so the date starts null and all four sub-objects exist before any property or
    ''' conversion uses them; Status and Releases keep their default of 0.
    ''' </summary>
    Private Sub Class_Initialize_Renamed()
        mvarTransactionId = 0
        mvarDate = New GBDate
        mvarDate.SetDateTimeNull()
        mvarValidated = False

        mvarArea = New GArea
        mvarCheckpoint = New GCheckPoint
        mvarGate = New GGate
        mvarVenue = New GVenue
    End Sub
    Public Sub New()
        MyBase.New()
        Class_Initialize_Renamed()
    End Sub

    Private Sub Class_Terminate_Renamed()
        mvarArea = Nothing
        mvarCheckpoint = Nothing
        mvarGate = Nothing
        mvarVenue = Nothing
    End Sub

End Class
