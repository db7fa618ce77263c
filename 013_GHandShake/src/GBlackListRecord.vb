Imports GBasic

''' <summary>
''' One blacklist entry: the data carrier (UTID and coding) or one of its permissions (UPID) to
''' block or unblock, with the blocking type and reason. Written as a "BlacklistRecord" node.
''' </summary>
Public Class GBlackListRecord

    Private Const NodeName As String = "BlacklistRecord"

    Private Const NodeNameAction As String = "Action"
    Private Const NodeNameUTID As String = "UTID"
    Private Const NodeNameCoding As String = "Coding"
    Private Const NodeNameUPID As String = "UPID"
    Private Const NodeNameBlockingType As String = "BlockingType"
    Private Const NodeNameBlockingReason As String = "BlockingReason"

    ''' <summary>
    ''' The four enum fields are written as text: Action as one letter, the other three as their
    ''' integer values.
    ''' </summary>
    Private mvarAction As EACHS2Action
    Private mvarUTID As String = ""
    Private mvarCoding As EACHS2Coding
    Private mvarUPID As String = ""
    Private mvarBlockingType As EACHS2BlockingType
    Private mvarBlockingReason As EACHS2BlockingReason

    ''' <summary>
    ''' Shows only the action text and the carrier UTID; UPID and the blocking details are left out.
    ''' </summary>
    Public Overrides Function ToString() As String
        Return String.Format("{0} BlacklistRecord {1}", EACHS2ActionToString(mvarAction), mvarUTID)
    End Function

    Public Property Action() As EACHS2Action
        Get
            Action = mvarAction
        End Get
        Set(ByVal Value As EACHS2Action)
            mvarAction = Value
        End Set
    End Property

    ''' <summary>
    ''' UTID and Coding have no setters, so they change only together here or when
    ''' ConvertFromXMLNode writes the fields directly.
    ''' </summary>
    Public Sub SetCodingAndUTID(ByVal coding As EACHS2Coding, ByVal UTID As String)
        mvarCoding = coding
        mvarUTID = UTID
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

    ''' <summary>The permission blocked by a permission blocking; empty for the whole carrier.</summary>
    Public Property UPID() As String
        Get
            UPID = mvarUPID
        End Get
        Set(ByVal Value As String)
            mvarUPID = Value
        End Set
    End Property

    Public Property BlockingType() As EACHS2BlockingType
        Get
            BlockingType = mvarBlockingType
        End Get
        Set(ByVal Value As EACHS2BlockingType)
            mvarBlockingType = Value
        End Set
    End Property

    Public Property BlockingReason() As EACHS2BlockingReason
        Get
            BlockingReason = mvarBlockingReason
        End Get
        Set(ByVal Value As EACHS2BlockingReason)
            mvarBlockingReason = Value
        End Set
    End Property

    ''' <summary>
    ''' Returns Nothing if a child cannot be added. Action is left out when None, UPID when empty.
    ''' </summary>
    Public Function ConvertToXMLNode() As GBXMLNode

        Dim add As Boolean = True
        Dim XMLRecord As New GBXMLNode
        XMLRecord.Name = NodeName

        ' The letters I, D and U are the same ones ConvertFromXMLNode maps back. Any other action
        ' adds no child and leaves add True, so the rest of the record is still written.
        Select Case Action
            Case EACHS2Action.EACHS2AInsert
                add = XMLRecord.AddChild(New GBXMLNode With {.Name = NodeNameAction, .Value = "I"})
            Case EACHS2Action.EACHS2ADelete
                add = XMLRecord.AddChild(New GBXMLNode With {.Name = NodeNameAction, .Value = "D"})
            Case EACHS2Action.EACHS2AUpdate
                add = XMLRecord.AddChild(New GBXMLNode With {.Name = NodeNameAction, .Value = "U"})
        End Select

        ' Each AddChild runs only while every earlier one succeeded, so the first refusal stops
        ' the chain. The children keep this order: Action, UTID, Coding, UPID, BlockingType,
        ' BlockingReason.
        If add Then add = XMLRecord.AddChild(New GBXMLNode With {.Name = NodeNameUTID, .Value = UTID})
        ' An enum member whose value is 2 is written as "2", which the read side parses back with
        ' Int32.TryParse.
        If add Then add = XMLRecord.AddChild(New GBXMLNode With {.Name = NodeNameCoding, .Value = CStr(CInt(Coding))})
        If add And UPID <> "" Then add = XMLRecord.AddChild(New GBXMLNode With {.Name = NodeNameUPID, .Value = UPID})
        If add Then add = XMLRecord.AddChild(New GBXMLNode With {.Name = NodeNameBlockingType, .Value = CStr(CInt(BlockingType))})
        If add Then add = XMLRecord.AddChild(New GBXMLNode With {.Name = NodeNameBlockingReason, .Value = CStr(CInt(BlockingReason))})

        ' A node that lost a child part way is dropped rather than returned incomplete.
        If Not add Then XMLRecord = Nothing
        Return XMLRecord

    End Function

    ''' <summary>
    ''' UTID, Coding, BlockingType and BlockingReason are required; Action and UPID are optional.
    ''' An unknown action letter, blocking type or reason fails the read.
    ''' </summary>
    Public Function ConvertFromXMLNode(ByRef XMLBlacklistRecord As GBXMLNode) As Boolean

        Dim success As Boolean
        Dim child As GBXMLNode
        Dim number As Integer

        ' Each step below runs only while success is still True. Fields set by earlier steps are
        ' not rolled back, so a read that fails at BlockingType leaves the new Action, UTID and
        ' Coding in place.
        success = XMLBlacklistRecord IsNot Nothing
        If success Then success = XMLBlacklistRecord.Name = NodeName

        If success Then
            child = XMLBlacklistRecord.GetChildFromName(NodeNameAction)
            If child IsNot Nothing Then
                ' Only the exact letters I, D and U are accepted. An Action child with any other
                ' text, such as "X", fails the read, whereas having no Action child at all keeps
                ' the current Action.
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
            child = XMLBlacklistRecord.GetChildFromName(NodeNameUTID)
            success = child IsNot Nothing
            ' Written to the field because UTID is read-only.
            If success Then mvarUTID = child.Value
        End If

        If success Then
            child = XMLBlacklistRecord.GetChildFromName(NodeNameCoding)
            ' Unlike BlockingType and BlockingReason, Coding is not checked with IsDefined: any
            ' integer that parses is cast, while text such as "abc" fails.
            success = child IsNot Nothing AndAlso Int32.TryParse(child.Value, number)
            If success Then mvarCoding = CType(number, EACHS2Coding)
        End If

        If success Then
            child = XMLBlacklistRecord.GetChildFromName(NodeNameUPID)
            ' A missing UPID child leaves the UPID already held, rather than clearing it.
            If child IsNot Nothing Then UPID = child.Value
        End If

        If success Then
            child = XMLBlacklistRecord.GetChildFromName(NodeNameBlockingType)
            ' The value must parse and match a defined member, so a number with no member fails
            ' here even though it parsed.
            success = child IsNot Nothing AndAlso Int32.TryParse(child.Value, number) AndAlso [Enum].IsDefined(GetType(EACHS2BlockingType), number)
            If success Then BlockingType = CType(number, EACHS2BlockingType)
        End If

        If success Then
            child = XMLBlacklistRecord.GetChildFromName(NodeNameBlockingReason)
            success = child IsNot Nothing AndAlso Int32.TryParse(child.Value, number) AndAlso [Enum].IsDefined(GetType(EACHS2BlockingReason), number)
            If success Then BlockingReason = CType(number, EACHS2BlockingReason)
        End If

        ConvertFromXMLNode = success

    End Function

End Class
