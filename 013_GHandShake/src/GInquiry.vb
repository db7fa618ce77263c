' GInquiry holds one inquiry and converts it to and from a GBXMLNode tree. Its scalar fields
' become attributes or child nodes. The permission, ticket and counter lists become nested child
' nodes, each built by that item's own ConvertToXMLNode. ConvertFromXMLNode walks an "Inquiry"
' node, fills the fields and appends parsed items through the Add methods. Each list has its own
' cursor field, so GetFirst must be called before GetNext, and any call that resets a cursor
' restarts the enumeration of that list.
Imports GBasic
Imports GGlobal

Public Class GInquiry

    Private Const NodeName As String = "Inquiry"

    Private Const AttrNameType As String = "Type"
    Private Const AttrNameOption As String = "Option"
    Private Const AttrNamePermissionStatus As String = "Status"

    Private Const AttrNameFrom As String = "From"
    Private Const AttrNameTo As String = "To"

    Private Const NodeNameLastTransactionId As String = "LastTransactionId"

    Private Const NodeNameUTID As String = "UTID"

    Private Const NodeNameCoding As String = "Coding"

    Private Const NodeNamePermission As String = "Permission"
    Private Const NodeNameTicket As String = "Ticket"
    Private Const NodeNameCounter As String = "Counter"

    ''' <summary>
    ''' Text written to and read from the Type attribute for each EACHS2InquiryType member; the
    ''' Select blocks in both conversion methods must keep these pairs in step.
    ''' </summary>
    Private Const AttrNameInquiryTypeTicketUsage = "TicketUsage"
    Private Const AttrNameInquiryTypePermissions = "Permissions"
    Private Const AttrNameInquiryTypeTransactions = "Transactions"
    Private Const AttrNameInquiryTypeTimeTicketPeriod = "TimeTicketPeriod"
    Private Const AttrNameInquiryTypeCounter = "Counter"
    Private Const AttrNameInquiryTypePoints = "Points"
    Private Const AttrNameInquiryTypeDays = "Days"

    Private mvarType As EACHS2InquiryType ' Local copy

    Private mvarOption As EACHS2InquiryOption ' Local copy

    Private mvarPermissionStatus As EACHS2InquiryPermissionStatus ' Local copy

    ''' <summary>
    ''' Both dates start null in New, and ConvertToXMLNode writes From or To only while it is not
    ''' null.
    ''' </summary>
    Private mvarFrom As GBDate ' loacal copy
    Private mvarTo As GBDate ' loacal copy

    ''' <summary>
    ''' -1 means no last transaction id; New sets it, and ConvertToXMLNode leaves out the
    ''' LastTransactionId child while the field holds -1.
    ''' </summary>
    Private mvarLastTransactionId As Integer
    Private mvarUTID As String

    Private mvarCoding As EACHS2Coding ' Local copy

    ''' <summary>
    ''' Lists keep insertion order, which is also the order of the child nodes that ConvertToXMLNode
    ''' writes.
    ''' </summary>
    Private mcolPermissions As New List(Of GPermission)
    Private mcolTickets As New List(Of GTicket)
    Private mcolCounters As New List(Of GCounter)

    ''' <summary>
    ''' Index of the item last returned by GetFirstPermission or GetNextPermission; each list has
    ''' its own cursor, shared by every caller of the instance.
    ''' </summary>
    Private CurrentPermission As Integer ' auxiliary variable to enumerate
    Private CurrentTicket As Integer ' auxiliary variable to enumerate
    Private CurrentCounter As Integer ' auxiliary variable to enumerate

    ''' <summary>
    ''' Null dates, status None and the -1 id let ConvertToXMLNode tell unset values from real ones;
    ''' type, option and coding keep their enum defaults.
    ''' </summary>
    Sub New()
        mvarFrom = New GBDate
        mvarFrom.SetDateTimeNull()
        mvarTo = New GBDate
        mvarTo.SetDateTimeNull()

        mvarPermissionStatus = EACHS2InquiryPermissionStatus.None

        mvarLastTransactionId = -1
    End Sub

    ''' <summary>
    ''' Builds a short label from the type name, then adds the status and UTID only when set; for
    ''' example, type EACHS2ITPermissions, status None and UTID "A1" give "Inquiry
    ''' EACHS2ITPermissions A1".
    ''' </summary>
    Public Overrides Function ToString() As String
        Dim sb As New System.Text.StringBuilder("Inquiry ")
        sb.Append(mvarType.ToString)
        If mvarPermissionStatus <> EACHS2InquiryPermissionStatus.None Then
            sb.Append(" ")
            sb.Append(mvarPermissionStatus.ToString)
        End If
        If Not String.IsNullOrEmpty(mvarUTID) Then
            sb.Append(" ")
            sb.Append(mvarUTID)
        End If
        Return sb.ToString
    End Function


    Public Property TType() As EACHS2InquiryType
        Get
            TType = mvarType
        End Get
        Set(Type As EACHS2InquiryType)
            mvarType = Type
        End Set
    End Property


    Public Property OOption() As EACHS2InquiryOption
        Get
            OOption = mvarOption
        End Get
        Set(Options As EACHS2InquiryOption)
            mvarOption = Options
        End Set
    End Property


    Public Property PermissionStatus() As EACHS2InquiryPermissionStatus
        Get
            PermissionStatus = mvarPermissionStatus
        End Get
        Set(PermissionStatus As EACHS2InquiryPermissionStatus)
            mvarPermissionStatus = PermissionStatus
        End Set
    End Property

    ''' <summary>
    ''' The getter returns the stored GBDate object itself, so ConvertFromXMLNode fills this same
    ''' instance when it parses the From attribute; TTo works the same way.
    ''' </summary>
    Public Property From() As GBDate
        Get
            From = mvarFrom
        End Get
        Set(From As GBDate)
            mvarFrom = From
        End Set
    End Property

    Public Property TTo() As GBDate
        Get
            TTo = mvarTo
        End Get
        Set([To] As GBDate)
            mvarTo = [To]
        End Set
    End Property

    Public Property LastTransactionId() As Integer
        Get
            LastTransactionId = mvarLastTransactionId
        End Get
        Set(LastTransactionId As Integer)
            mvarLastTransactionId = LastTransactionId
        End Set
    End Property

    Public Property UTID() As String
        Get
            UTID = mvarUTID
        End Get
        Set(UTID As String)
            mvarUTID = UTID
        End Set
    End Property


    Public Property Coding() As EACHS2Coding
        Get
            Coding = mvarCoding
        End Get
        Set(Coding As EACHS2Coding)
            mvarCoding = Coding
        End Set
    End Property

    ''' <summary>
    ''' Appends without checking for Nothing or duplicates.
    ''' </summary>
    Public Sub AddPermission(Permission As GPermission)
        mcolPermissions.Add(Permission)
    End Sub

    ''' <summary>
    ''' Resets the cursor to 0 and returns Nothing when the list is empty.
    ''' </summary>
    Public Function GetFirstPermission() As GPermission
        CurrentPermission = 0
        If (CurrentPermission < GetNumberOfPermission()) Then
            GetFirstPermission = mcolPermissions(CurrentPermission)
        Else
            GetFirstPermission = Nothing
        End If
    End Function
    ''' <summary>
    ''' Moves the cursor forward one. With two permissions, GetFirst returns index 0 and the first
    ''' GetNext returns index 1. The next GetNext sees index 2 and returns Nothing, as does every
    ''' later call until GetFirst resets the cursor.
    ''' </summary>
    Public Function GetNextPermission() As GPermission
        CurrentPermission = CurrentPermission + 1
        If (CurrentPermission < GetNumberOfPermission()) Then
            GetNextPermission = mcolPermissions.Item(CurrentPermission)
        Else
            GetNextPermission = Nothing
        End If
    End Function
    Public Function GetNumberOfPermission() As Integer
        GetNumberOfPermission = mcolPermissions.Count
    End Function

    ''' <summary>
    ''' Linear search by UPId through GetFirstPermission and GetNextPermission; returns the first
    ''' match, or Nothing when none matches. It leaves the shared cursor on the match, so calling it
    ''' during an outer enumeration of permissions restarts that enumeration.
    ''' </summary>
    Public Function GetPermission(UPID As String) As GPermission
        GetPermission = GetFirstPermission()
        Do While Not (GetPermission Is Nothing)
            If GetPermission.UPId = UPID Then
                Exit Do
            End If
            GetPermission = GetNextPermission()
        Loop
    End Function

    Public Sub AddCounter(Counter As GCounter)
        mcolCounters.Add(Counter)
    End Sub

    ''' <summary>
    ''' Same cursor scheme as the permission methods, applied to the counter list.
    ''' </summary>
    Public Function GetFirstCounter() As GCounter
        CurrentCounter = 0
        If (CurrentCounter < GetNumberOfCounter()) Then
            GetFirstCounter = mcolCounters(CurrentCounter)
        Else
            GetFirstCounter = Nothing
        End If
    End Function
    Public Function GetNextCounter() As GCounter
        CurrentCounter = CurrentCounter + 1
        If (CurrentCounter < GetNumberOfCounter()) Then
            GetNextCounter = mcolCounters.Item(CurrentCounter)
        Else
            GetNextCounter = Nothing
        End If
    End Function
    Public Function GetNumberOfCounter() As Integer
        GetNumberOfCounter = mcolCounters.Count
    End Function

    Public Sub AddTicket(Ticket As GTicket)
        mcolTickets.Add(Ticket)
    End Sub

    ''' <summary>
    ''' Same cursor scheme as the permission methods, applied to the ticket list.
    ''' </summary>
    Public Function GetFirstTicket() As GTicket
        CurrentTicket = 0
        If (CurrentTicket < GetNumberOfTicket()) Then
            GetFirstTicket = mcolTickets(CurrentTicket)
        Else
            GetFirstTicket = Nothing
        End If
    End Function
    Public Function GetNextTicket() As GTicket
        CurrentTicket = CurrentTicket + 1
        If (CurrentTicket < GetNumberOfTicket()) Then
            GetNextTicket = mcolTickets.Item(CurrentTicket)
        Else
            GetNextTicket = Nothing
        End If
    End Function
    Public Function GetNumberOfTicket() As Integer
        GetNumberOfTicket = mcolTickets.Count
    End Function


    ''' <summary>
    ''' Builds an "Inquiry" node with each step guarded by success; once AddAttribute or AddChild
    ''' reports failure, later steps are skipped and the method returns Nothing instead of a partial
    ''' node.
    ''' </summary>
    Public Function ConvertToXMLNode() As GBXMLNode
        Dim XMLNode As New GBXMLNode
        Dim XMLAttribute As GBXMLNode
        Dim XMLChild As GBXMLNode

        Dim Permission As GPermission
        Dim Ticket As GTicket
        Dim Counter As GCounter

        XMLNode.Name = NodeName

        Dim success As Boolean

        XMLAttribute = New GBXMLNode
        XMLAttribute.Name = AttrNameType
        ' Maps the enum to its fixed text, so the XML carries names rather than numbers.
        Select Case TType
            Case EACHS2InquiryType.EACHS2ITTicketUsage
                XMLAttribute.Value = AttrNameInquiryTypeTicketUsage
            Case EACHS2InquiryType.EACHS2ITTransactions
                XMLAttribute.Value = AttrNameInquiryTypeTransactions
            Case EACHS2InquiryType.EACHS2ITPermissions
                XMLAttribute.Value = AttrNameInquiryTypePermissions
            Case EACHS2InquiryType.EACHS2ITTimeTicketPeriod
                XMLAttribute.Value = AttrNameInquiryTypeTimeTicketPeriod
            Case EACHS2InquiryType.EACHS2ITCounter
                XMLAttribute.Value = AttrNameInquiryTypeCounter
            Case EACHS2InquiryType.EACHS2ITPoints
                XMLAttribute.Value = AttrNameInquiryTypePoints
            Case EACHS2InquiryType.EACHS2ITDays
                XMLAttribute.Value = AttrNameInquiryTypeDays
        End Select
        success = XMLNode.AddAttribute(XMLAttribute)

        If success Then
            ' EACHS2IOAll is not written. Any other option goes out as its numeric value, which
            ' ConvertFromXMLNode reads back with CInt.
            If Not OOption = EACHS2InquiryOption.EACHS2IOAll Then
                XMLAttribute = New GBXMLNode
                XMLAttribute.Name = AttrNameOption
                XMLAttribute.Value = OOption
                success = XMLNode.AddAttribute(XMLAttribute)
            End If
        End If

        If success Then
            ' Unlike the option, the status is written by its member name through ToString.
            If Not PermissionStatus = EACHS2InquiryPermissionStatus.None Then
                XMLAttribute = New GBXMLNode
                XMLAttribute.Name = AttrNamePermissionStatus
                XMLAttribute.Value = mvarPermissionStatus.ToString
                success = XMLNode.AddAttribute(XMLAttribute)
            End If
        End If

        If success Then
            If Not From.DateTimeIsNull Then
                XMLAttribute = New GBXMLNode
                XMLAttribute.Name = AttrNameFrom
                XMLAttribute.Value = From.ConvertToISO8601DateTime
                success = XMLNode.AddAttribute(XMLAttribute)
            End If
        End If

        If success Then
            If Not TTo.DateTimeIsNull Then
                XMLAttribute = New GBXMLNode
                XMLAttribute.Name = AttrNameTo
                XMLAttribute.Value = TTo.ConvertToISO8601DateTime
                success = XMLNode.AddAttribute(XMLAttribute)
            End If
        End If


        If success Then
            ' Skips the child while the id holds the -1 sentinel.
            If LastTransactionId <> -1 Then
                XMLChild = New GBXMLNode
                XMLChild.Name = NodeNameLastTransactionId
                XMLChild.Value = LastTransactionId
                success = XMLNode.AddChild(XMLChild)
            End If
        End If

        If success Then
            ' In Visual Basic, comparing Nothing with "" gives True, so a null UTID is left out as
            ' well as an empty one.
            If UTID <> "" Then
                XMLChild = New GBXMLNode
                XMLChild.Name = NodeNameUTID
                XMLChild.Value = UTID
                success = XMLNode.AddChild(XMLChild)
            End If
        End If

        ' Coding is written on every successful path, even at its default value.
        If success Then
            XMLChild = New GBXMLNode
            XMLChild.Name = NodeNameCoding
            XMLChild.Value = Coding
            success = XMLNode.AddChild(XMLChild)
        End If

        If success Then
            ' Item nodes follow the scalar children: permissions first, then tickets, then
            ' counters. An item whose conversion returns Nothing is skipped without failing, while
            ' a failed AddChild stops the loop and the whole result.
            For Each Permission In mcolPermissions
                XMLChild = Permission.ConvertToXMLNode()
                If Not XMLChild Is Nothing Then
                    success = XMLNode.AddChild(XMLChild)
                End If
                If Not success Then Exit For
            Next
        End If

        If success Then
            For Each Ticket In mcolTickets
                XMLChild = Ticket.ConvertToXMLNode
                If Not XMLChild Is Nothing Then
                    success = XMLNode.AddChild(XMLChild)
                End If
                If Not success Then Exit For
            Next
        End If

        If success Then
            For Each Counter In mcolCounters
                XMLChild = Counter.ConvertToXMLNode
                If Not XMLChild Is Nothing Then
                    success = XMLNode.AddChild(XMLChild)
                End If
                If Not success Then Exit For
            Next
        End If

        If Not success Then
            XMLNode = Nothing
        End If

        ConvertToXMLNode = XMLNode
    End Function

    ''' <summary>
    ''' Fills this instance from an "Inquiry" node and returns False if the node is Nothing, has
    ''' another name or holds rejected values; fields set before a failure keep their new values.
    ''' </summary>
    Public Function ConvertFromXMLNode(ByRef XMLInquiry As GBXMLNode) As Boolean
        Dim success As Boolean
        Dim XMLAttribute As GBXMLNode
        Dim XMLChild As GBXMLNode

        Dim Permission As GPermission
        Dim Ticket As GTicket
        Dim Counter As GCounter

        success = Not (XMLInquiry Is Nothing)
        If success Then
            success = (XMLInquiry.Name = NodeName)
        End If

        If success Then
            XMLAttribute = XMLInquiry.GetAttribute(AttrNameType)
            success = Not (XMLAttribute Is Nothing)
            If success Then
                ' Text outside the seven known names fails the whole read; "Properties" is also
                ' read as the permissions type.
                Select Case XMLAttribute.Value
                    Case AttrNameInquiryTypeTicketUsage
                        TType = EACHS2InquiryType.EACHS2ITTicketUsage
                    Case AttrNameInquiryTypePermissions, "Properties"
                        TType = EACHS2InquiryType.EACHS2ITPermissions
                    Case AttrNameInquiryTypeTransactions
                        TType = EACHS2InquiryType.EACHS2ITTransactions
                    Case AttrNameInquiryTypeTimeTicketPeriod
                        TType = EACHS2InquiryType.EACHS2ITTimeTicketPeriod
                    Case AttrNameInquiryTypeCounter
                        TType = EACHS2InquiryType.EACHS2ITCounter
                    Case AttrNameInquiryTypePoints
                        TType = EACHS2InquiryType.EACHS2ITPoints
                    Case AttrNameInquiryTypeDays
                        TType = EACHS2InquiryType.EACHS2ITDays
                    Case Else
                        success = False
                End Select
            End If
        End If

        If success Then
            ' A missing Option attribute leaves OOption as it was, so a node written with
            ' EACHS2IOAll, which omits it, reads back as EACHS2IOAll only if the field already
            ' held that value.
            XMLAttribute = XMLInquiry.GetAttribute(AttrNameOption)
            If Not XMLAttribute Is Nothing Then
                OOption = CInt(XMLAttribute.Value)
            End If
            ' Status is read back by its member name, as ConvertToXMLNode writes it.
            XMLAttribute = XMLInquiry.GetAttribute(AttrNamePermissionStatus)
            If Not XMLAttribute Is Nothing Then [Enum].TryParse(XMLAttribute.Value, mvarPermissionStatus)
        End If

        If success Then
            XMLAttribute = XMLInquiry.GetAttribute(AttrNameFrom)
            If Not XMLAttribute Is Nothing Then
                ' A From text that ConvertFromISO8601DateTime rejects fails the read; a missing
                ' one leaves the date unchanged.
                success = From.ConvertFromISO8601DateTime(XMLAttribute.Value)
            End If
        End If

        If success Then
            XMLAttribute = XMLInquiry.GetAttribute(AttrNameTo)
            If Not XMLAttribute Is Nothing Then
                success = TTo.ConvertFromISO8601DateTime(XMLAttribute.Value)
            End If
        End If

        If success Then
            XMLChild = XMLInquiry.GetChildFromName(NodeNameLastTransactionId)
            If Not (XMLChild Is Nothing) Then
                ' CInt throws on text that is not numeric instead of setting success to False; a
                ' missing child leaves the id unchanged.
                LastTransactionId = CInt(XMLChild.Value)
            End If
        End If

        If success Then
            XMLChild = XMLInquiry.GetChildFromName(NodeNameUTID)
            If Not (XMLChild Is Nothing) Then
                ' Unlike the option and the dates, a missing UTID clears the field to "".
                UTID = XMLChild.Value
            Else
                UTID = ""
            End If
        End If

        If success Then
            XMLChild = XMLInquiry.GetChildFromName(NodeNameCoding)
            If Not (XMLChild Is Nothing) Then
                Coding = CInt(XMLChild.Value)
            End If
        End If

        If success Then
            ' Three separate passes over the children, each restarted with GetFirstChild, pick one
            ' item kind each, so items may appear in any order in the node. An item whose own
            ' conversion fails is dropped without failing the inquiry. Parsed items are appended
            ' to whatever the lists already hold.
            XMLChild = XMLInquiry.GetFirstChild()
            Do While Not (XMLChild Is Nothing)
                If XMLChild.Name = NodeNamePermission Then
                    Permission = New GPermission()
                    If Permission.ConvertFromXMLNode(XMLChild) Then
                        AddPermission(Permission)
                    End If
                End If

                XMLChild = XMLInquiry.GetNextChild
            Loop
        End If

        If success Then
            XMLChild = XMLInquiry.GetFirstChild()
            Do While Not (XMLChild Is Nothing)
                ' A "Whitelist" child is also parsed as a ticket.
                If XMLChild.Name = NodeNameTicket Or XMLChild.Name = "Whitelist" Then
                    Ticket = New GTicket()
                    If Ticket.ConvertFromXMLNode(XMLChild) Then
                        AddTicket(Ticket)
                    End If
                End If

                XMLChild = XMLInquiry.GetNextChild
            Loop
        End If

        If success Then
            XMLChild = XMLInquiry.GetFirstChild()
            Do While Not (XMLChild Is Nothing)
                If XMLChild.Name = NodeNameCounter Then
                    Counter = New GCounter()
                    If Counter.ConvertFromXMLNode(XMLChild) Then
                        AddCounter(Counter)
                    End If
                End If

                XMLChild = XMLInquiry.GetNextChild
            Loop
        End If


        ConvertFromXMLNode = success
    End Function

End Class
