' Defines two data objects, a venue and a whitelist record, that each round-trip through a
' GBXMLNode tree. Both ConvertToXMLNode methods chain a Boolean so that the first failed
' AddAttribute or AddChild skips every later step and yields Nothing instead of a partial node.
' Both ConvertFromXMLNode methods check the node name first, then read fields in a fixed order and
' stop at the first required field that is missing or invalid. Fields already assigned before a
' failure keep their new values. The whitelist record also owns a list of GPermission objects,
' walked with a first/next cursor and serialized as child nodes.
Imports GBasic
Imports GGlobal
Imports GDevice.GDeclaration
Imports GDevice.GClass

#Region "Venue"

''' <summary>
''' Holds a venue name plus four flags and maps them to a single "Venue" element whose values are
''' all stored as attributes.
''' </summary>
Public Class GVenue

    ''' <summary>
    ''' Element and attribute names below form the XML contract shared by ConvertToXMLNode and
    ''' ConvertFromXMLNode, so renaming one breaks reading of previously written data.
    ''' </summary>
    Private Const NodeName As String = "Venue"

    Private Const AttrNameName As String = "Name"
    Private Const AttrNameEntry As String = "Entry"
    Private Const AttrNameExit As String = "Exit"
    Private Const AttrNameFE As String = "FE"
    Private Const AttrNameFDE As String = "FDE"

    Private mvarName As String
    Public Property Name() As String
        Get
            Name = mvarName
        End Get
        Set(ByVal Value As String)
            mvarName = Value
        End Set
    End Property

    Private mvarEntry As Boolean
    Public Property Entry() As Boolean
        Get
            Entry = mvarEntry
        End Get
        Set(ByVal Value As Boolean)
            mvarEntry = Value
        End Set
    End Property

    Private mvarExit As Boolean
    Public Property EExit() As Boolean
        Get
            EExit = mvarExit
        End Get
        Set(ByVal Value As Boolean)
            mvarExit = Value
        End Set
    End Property

    Private mvarFE As Boolean
    Public Property FirstEntry() As Boolean
        Get
            FirstEntry = mvarFE
        End Get
        Set(ByVal Value As Boolean)
            mvarFE = Value
        End Set
    End Property

    Private mvarFDE As Boolean
    Public Property FirstDayEntry() As Boolean
        Get
            FirstDayEntry = mvarFDE
        End Get
        Set(ByVal Value As Boolean)
            mvarFDE = Value
        End Set
    End Property

    ''' <summary>
    ''' Writes Name and then the four flags as attributes, in that order; each flag becomes "1" or
    ''' "0", so Entry = True, EExit = False gives Entry="1" Exit="0".
    ''' </summary>
    Public Function ConvertToXMLNode() As GBXMLNode

        Dim add As Boolean
        Dim NewNode As GBXMLNode

        ConvertToXMLNode = New GBXMLNode
        ConvertToXMLNode.Name = NodeName

        ' An empty Name sets add to False, so no attribute is written and the method returns
        ' Nothing rather than a nameless venue.
        add = Name <> ""
        If add Then
            NewNode = New GBXMLNode
            NewNode.Name = AttrNameName
            NewNode.Value = Name
            add = ConvertToXMLNode.AddAttribute(NewNode)
        End If

        If add Then
            NewNode = New GBXMLNode
            NewNode.Name = AttrNameEntry
            NewNode.Value = IIf(mvarEntry, "1", "0")
            add = ConvertToXMLNode.AddAttribute(NewNode)
        End If

        If add Then
            NewNode = New GBXMLNode
            NewNode.Name = AttrNameExit
            NewNode.Value = IIf(mvarExit, "1", "0")
            add = ConvertToXMLNode.AddAttribute(NewNode)
        End If

        If add Then
            NewNode = New GBXMLNode
            NewNode.Name = AttrNameFE
            NewNode.Value = IIf(mvarFE, "1", "0")
            add = ConvertToXMLNode.AddAttribute(NewNode)
        End If

        If add Then
            NewNode = New GBXMLNode
            NewNode.Name = AttrNameFDE
            NewNode.Value = IIf(mvarFDE, "1", "0")
            add = ConvertToXMLNode.AddAttribute(NewNode)
        End If

        ' Returning Nothing on any failure means callers never receive a partially filled element.
        If Not add Then ConvertToXMLNode = Nothing

    End Function


    ''' <summary>
    ''' All five attributes are required; each lookup rescans from the first attribute, so attribute
    ''' order in the element does not matter. A flag is True only for the exact text "1"; "0",
    ''' "true" or "yes" all read as False.
    ''' </summary>
    Public Function ConvertFromXMLNode(ByRef XMLVenue As GBXMLNode) As Boolean

        Dim success As Boolean

        success = XMLVenue IsNot Nothing
        If success Then success = XMLVenue.Name = NodeName

        Dim attribute As GBXMLNode

        If success Then

            attribute = XMLVenue.GetFirstAttribute
            ' The scan uses the node's internal attribute cursor, so each block must restart with
            ' GetFirstAttribute before calling GetNextAttribute.
            Do Until attribute Is Nothing
                If attribute.Name = AttrNameName Then Exit Do
                attribute = XMLVenue.GetNextAttribute
            Loop
            ' If the loop ran off the end, attribute is Nothing and the whole conversion fails,
            ' leaving later fields untouched.
            success = Not attribute Is Nothing
            If success Then Name = attribute.Value

        End If

        If success Then

            attribute = XMLVenue.GetFirstAttribute
            Do Until attribute Is Nothing
                If attribute.Name = AttrNameEntry Then Exit Do
                attribute = XMLVenue.GetNextAttribute
            Loop
            success = Not attribute Is Nothing
            ' The second "=" is a comparison, so Entry receives the Boolean result of testing the
            ' value against "1".
            If success Then Entry = attribute.Value = "1"

        End If

        If success Then

            attribute = XMLVenue.GetFirstAttribute
            Do Until attribute Is Nothing
                If attribute.Name = AttrNameExit Then Exit Do
                attribute = XMLVenue.GetNextAttribute
            Loop
            success = Not attribute Is Nothing
            If success Then EExit = attribute.Value = "1"

        End If

        If success Then

            attribute = XMLVenue.GetFirstAttribute
            Do Until attribute Is Nothing
                If attribute.Name = AttrNameFE Then Exit Do
                attribute = XMLVenue.GetNextAttribute
            Loop
            success = Not attribute Is Nothing
            If success Then FirstEntry = attribute.Value = "1"

        End If

        If success Then

            attribute = XMLVenue.GetFirstAttribute
            Do Until attribute Is Nothing
                If attribute.Name = AttrNameFDE Then Exit Do
                attribute = XMLVenue.GetNextAttribute
            Loop
            success = Not attribute Is Nothing
            If success Then FirstDayEntry = attribute.Value = "1"

        End If

        ConvertFromXMLNode = success

    End Function

    ''' <summary>
    ''' Sets defaults so a fresh venue has an empty name (and therefore cannot be serialized) and
    ''' all flags False.
    ''' </summary>
    Private Sub Class_Initialize_Renamed()

        Name = ""

        Entry = False
        EExit = False
        FirstEntry = False
        FirstDayEntry = False

    End Sub

    Public Sub New()
        MyBase.New()
        Class_Initialize_Renamed()
    End Sub

End Class

#End Region

#Region "Whitelist"

Public Enum DataCarrierStatusEnum
    Unknown
    Blocked
    NotBlocked
End Enum

''' <summary>
''' One whitelist entry holding an action, a UTID with its coding, an optional expiry, an optional
''' UPID count and any number of permissions.
''' </summary>
Public Class GWhiteListRecord

    Private Const NodeName As String = "WhitelistRecord"

    ' Backward compatibility
    Private Const NodeNameWhitelist As String = "Whitelist"

    Private Const AttrNameExpire As String = "Expire"
    Private Const NodeNameAction As String = "Action"
    Private Const NodeNameUTID As String = "UTID"
    Private Const NodeNameCoding As String = "Coding"
    Private Const NodeNameNumberOfUPID As String = "NumberOfUPID"
    Private Const NodeNamePermission As String = "Permission"

    Private mvarExpire As GBDate
    Private mvarAction As EACHS2Action
    Private mvarUTID As String
    Private mvarCoding As EACHS2Coding


    ''' <summary>
    ''' The value -1 means "not set": it is the initial value, it suppresses the NumberOfUPID child
    ''' on write, and it is restored on read when the child is absent.
    ''' </summary>
    Private mvarNumberOfUPID As Integer

    Private mcolPermissions As New List(Of GPermission)

    ''' <summary>
    ''' Index shared by GetFirstPermission and GetNextPermission; it is not reset by AddPermission.
    ''' </summary>
    Private CurrentPermission As Integer

    ''' <summary>
    ''' Produces "&lt;action text&gt; WhitelistRecord &lt;UTID&gt; [&lt;UPIds joined by
    ''' commas&gt;]"; with no permissions the brackets are empty, e.g. "... WhitelistRecord X []".
    ''' </summary>
    Public Overrides Function ToString() As String

        Dim upidList As New List(Of String)

        For Each Permission As GPermission In mcolPermissions
            upidList.Add(Permission.UPId)
        Next

        Return String.Format("{0} WhitelistRecord {1} [{2}]", _
                             EACHS2ActionToString(mvarAction), mvarUTID,
                             String.Join(",", upidList))

    End Function

    ''' <summary>
    ''' ToArray builds a new array on each call, so replacing its elements does not change the
    ''' record's list.
    ''' </summary>
    Public ReadOnly Property Permissions() As GPermission()
        Get
            Return mcolPermissions.ToArray
        End Get
    End Property

    Public Property Expire() As GBDate
        Get
            Expire = mvarExpire
        End Get
        Set(ByVal Value As GBDate)
            mvarExpire = Value
        End Set
    End Property

    Public Property Action() As EACHS2Action
        Get
            Action = mvarAction
        End Get
        Set(ByVal Value As EACHS2Action)
            mvarAction = Value
        End Set
    End Property


    ''' <summary>
    ''' Coding and UTID are read-only properties and change only together, through these overloads
    ''' or ConvertFromXMLNode.
    ''' </summary>
    Public Sub SetCodingAndUTID(ByVal coding As EACHS2Coding, ByVal UTID As String)
        mvarCoding = coding
        mvarUTID = UTID
    End Sub

    Public Sub SetCodingAndUTID(ByVal chipId As EChipType, ByVal serialNumber As String)
        mvarCoding = MakeCoding(chipId)
        mvarUTID = MakeUTID(chipId, serialNumber)
    End Sub

    Public Sub SetCodingAndUTID(ByVal serialNumberFull As String)

        mvarCoding = MakeCoding(serialNumberFull)
        mvarUTID = MakeUTID(serialNumberFull)

    End Sub

    Public ReadOnly Property UTID() As String
        Get
            UTID = mvarUTID
        End Get
    End Property

    Public ReadOnly Property Coding() As EACHS2Coding
        Get
            Coding = mvarCoding
        End Get
    End Property

    Public Property NumberOfUPID() As Integer
        Get
            NumberOfUPID = mvarNumberOfUPID
        End Get
        Set(ByVal Value As Integer)
            mvarNumberOfUPID = Value
        End Set
    End Property

    Public Sub AddPermission(ByVal Permission As GPermission)
        mcolPermissions.Add(Permission)
    End Sub

    ''' <summary>
    ''' Resets the cursor to 0 and returns the first permission, or Nothing when the list is empty.
    ''' </summary>
    Public Function GetFirstPermission() As GPermission
        CurrentPermission = 0
        If CurrentPermission < GetNumberOfPermission() Then
            GetFirstPermission = mcolPermissions.Item(CurrentPermission)
        Else
            GetFirstPermission = Nothing
        End If
    End Function

    ''' <summary>
    ''' Advances the cursor even past the end, so repeated calls keep returning Nothing. If
    ''' GetFirstPermission was never called, the cursor starts at 0 and the first call here returns
    ''' item 1, skipping item 0.
    ''' </summary>
    Public Function GetNextPermission() As GPermission
        CurrentPermission = CurrentPermission + 1
        If CurrentPermission < GetNumberOfPermission() Then
            GetNextPermission = mcolPermissions.Item(CurrentPermission)
        Else
            GetNextPermission = Nothing
        End If
    End Function

    Public Function GetNumberOfPermission() As Integer
        GetNumberOfPermission = mcolPermissions.Count
    End Function

    ''' <summary>
    ''' Writes Expire as an attribute only when it is not null, and writes Action only when it is
    ''' not None. UTID and Coding are always written, and NumberOfUPID is written only when it is
    ''' not -1. Permissions are written last, in list order.
    ''' </summary>
    Public Function ConvertToXMLNode() As GBXMLNode

        Dim add As Boolean
        Dim NewNode As GBXMLNode

        ConvertToXMLNode = New GBXMLNode
        ConvertToXMLNode.Name = NodeName

        add = True

        If Not Expire.DateTimeIsNull Then
            NewNode = New GBXMLNode
            NewNode.Name = AttrNameExpire
            NewNode.Value = Expire.ConvertToISO8601DateTime
            add = ConvertToXMLNode.AddAttribute(NewNode)
        End If

        If add Then
            If Action <> EACHS2Action.EACHS2ANone Then
                NewNode = New GBXMLNode
                NewNode.Name = NodeNameAction
                ' Action is stored as a single letter, the same letters ConvertFromXMLNode maps
                ' back.
                Select Case Action
                    Case EACHS2Action.EACHS2AInsert
                        NewNode.Value = "I"
                    Case EACHS2Action.EACHS2ADelete
                        NewNode.Value = "D"
                    Case EACHS2Action.EACHS2AUpdate
                        NewNode.Value = "U"
                End Select
                add = ConvertToXMLNode.AddChild(NewNode)
            End If
        End If

        If add Then
            NewNode = New GBXMLNode
            NewNode.Name = NodeNameUTID
            NewNode.Value = UTID
            add = ConvertToXMLNode.AddChild(NewNode)
        End If

        If add Then
            NewNode = New GBXMLNode
            NewNode.Name = NodeNameCoding
            ' Coding is written as its numeric enum value, for example "3" for a member whose
            ' value is 3, and read back with CInt.
            NewNode.Value = CStr(CInt(Coding))
            add = ConvertToXMLNode.AddChild(NewNode)
        End If

        If add Then
            If NumberOfUPID <> -1 Then
                NewNode = New GBXMLNode
                NewNode.Name = NodeNameNumberOfUPID
                NewNode.Value = CStr(NumberOfUPID)
                add = ConvertToXMLNode.AddChild(NewNode)
            End If
        End If

        If add Then
            For Each Permission As GPermission In mcolPermissions
                NewNode = Permission.ConvertToXMLNode()
                ' A permission that converts to Nothing is skipped without failing the record, but
                ' a failed AddChild stops the loop and voids the result.
                If NewNode IsNot Nothing Then add = ConvertToXMLNode.AddChild(NewNode)
                If Not add Then Exit For
            Next Permission
        End If

        If Not add Then ConvertToXMLNode = Nothing

    End Function

    ''' <summary>
    ''' Accepts both the current element name and the older "Whitelist" name. Expire and Action are
    ''' optional, but when present they must parse. UTID and Coding are required, and NumberOfUPID
    ''' falls back to -1.
    ''' </summary>
    Public Function ConvertFromXMLNode(ByRef XMLWhitelistRecord As GBXMLNode) As Boolean

        Dim success As Boolean

        success = XMLWhitelistRecord IsNot Nothing

        If success Then success = XMLWhitelistRecord.Name = NodeName Or XMLWhitelistRecord.Name = NodeNameWhitelist

        Dim NewPermission As GPermission
        Dim child, attribute As GBXMLNode

        If success Then
            attribute = XMLWhitelistRecord.GetFirstAttribute
            Do Until attribute Is Nothing
                If attribute.Name = AttrNameExpire Then Exit Do
                attribute = XMLWhitelistRecord.GetNextAttribute
            Loop
            ' An Expire attribute that does not parse fails the record; an absent one leaves
            ' Expire unchanged.
            If attribute IsNot Nothing Then success = Expire.ConvertFromISO8601DateTime(attribute.Value)
        End If

        If success Then
            child = XMLWhitelistRecord.GetChildFromName(NodeNameAction)
            ' A missing Action child leaves the current Action value as it was, while an unknown
            ' letter fails the record.
            If child IsNot Nothing Then
                Select Case child.Value
                    Case "I"
                        Action = EACHS2Action.EACHS2AInsert
                    Case "D"
                        Action = EACHS2Action.EACHS2ADelete
                    Case "U"
                        Action = EACHS2Action.EACHS2AUpdate
                    Case Else
                        success = False
                End Select
            End If
        End If

        If success Then
            child = XMLWhitelistRecord.GetChildFromName(NodeNameUTID)
            success = child IsNot Nothing
            If success Then mvarUTID = child.Value
        End If

        If success Then
            child = XMLWhitelistRecord.GetChildFromName(NodeNameCoding)
            success = child IsNot Nothing
            ' CInt on non-numeric text throws an exception instead of setting success to False.
            If success Then mvarCoding = CType(CInt(child.Value), EACHS2Coding)
        End If

        If success Then
            child = XMLWhitelistRecord.GetChildFromName(NodeNameNumberOfUPID)
            If child IsNot Nothing Then
                NumberOfUPID = CInt(child.Value)
            Else
                NumberOfUPID = -1
            End If
        End If

        ' Every child named Permission is parsed in document order and appended to the existing
        ' list, which is not cleared first. The permission that fails parsing is still appended
        ' before the loop stops.
        If success Then
            child = XMLWhitelistRecord.GetFirstChild
            Do Until child Is Nothing
                If child.Name = NodeNamePermission Then
                    NewPermission = New GPermission
                    success = NewPermission.ConvertFromXMLNode(child)
                    AddPermission(NewPermission)
                    If Not success Then Exit Do
                End If

                child = XMLWhitelistRecord.GetNextChild()
            Loop
        End If

        ConvertFromXMLNode = success

    End Function

    ''' <summary>
    ''' A new record has a null Expire, so none is written, an empty UTID and NumberOfUPID -1;
    ''' Action and Coding keep their enum default values.
    ''' </summary>
    Private Sub Class_Initialize_Renamed()

        mvarExpire = New GBDate
        mvarExpire.SetDateTimeNull()
        mvarUTID = ""
        mvarNumberOfUPID = -1

    End Sub

    Public Sub New()
        MyBase.New()
        Class_Initialize_Renamed()
    End Sub


End Class

#End Region
