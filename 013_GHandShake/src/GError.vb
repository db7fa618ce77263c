' Carries one error reported over the handshake: a severity, a number, a description, and three
' lists of related TSProperty, whitelist and blacklist records. Callers append records with the
' Add methods and walk each list with its GetFirst/GetNext pair, which share one cursor per list
' held in this object. ConvertToXMLNode writes the Error node with the lists as child nodes in a
' fixed order. ConvertFromXMLNode parses such a node by scanning all children once per list type
' and appending what it finds.
Imports GBasic

Public Class GError

    Private Const NodeName As String = "Error"

    Private Const AttrNameType As String = "Type"

    Private Const NodeNameNumber As String = "Number"
    Private Const NodeNameDescription As String = "Description"
    Private Const NodeNameTSProperty As String = "TSProperty"
    Private Const NodeNameWhitelistRecord As String = "WhitelistRecord"
    Private Const NodeNameBlacklistRecord As String = "BlacklistRecord"

    Private mvarType As EACHS2ErrorType
    Private mvarNumber As EACHS2ErrorNumber
    Private mvarDescription As String

    Private mcolTSPropertys As List(Of GTSProperty)
    Private mcolWhitelistRecords As List(Of GWhiteListRecord)
    Private mcolBlacklistRecords As List(Of GBlackListRecord)
    '===============================
    Private CurrentTSProperty As Integer
    ''' <summary>
    ''' These cursors, and CurrentTSProperty above, are the list positions used by the
    ''' GetFirst/GetNext methods; each list has one, shared by every caller, so two walks over the
    ''' same list at once disturb each other.
    ''' </summary>
    Private CurrentWhitelistRecord As Integer
    Private CurrentBlacklistRecord As Integer

    Public Sub New()

        mcolTSPropertys = New List(Of GTSProperty)
        mcolWhitelistRecords = New List(Of GWhiteListRecord)
        mcolBlacklistRecords = New List(Of GBlackListRecord)

    End Sub

    Public Property TType() As EACHS2ErrorType
        Get
            TType = mvarType
        End Get
        Set(ByVal Value As EACHS2ErrorType)
            mvarType = Value
        End Set
    End Property

    Public Property Number() As EACHS2ErrorNumber
        Get
            Number = mvarNumber
        End Get
        Set(ByVal Value As EACHS2ErrorNumber)
            mvarNumber = Value
        End Set
    End Property

    Public Property Description() As String
        Get
            ' Returns the stored text with leading and trailing spaces removed.
            Description = Trim$(mvarDescription)
        End Get
        Set(ByVal Value As String)
            ' Only the first 100 characters are kept, e.g. a 150-character message is cut to
            ' characters 1 to 100.
            mvarDescription = Mid$(Value, 1, 100)
        End Set
    End Property

    Public Sub AddTSProperty(ByVal TSProperty As GTSProperty)
        mcolTSPropertys.Add(TSProperty)
    End Sub

    ''' <summary>
    ''' Resets the cursor to 0 and returns the first item, or Nothing for an empty list. Call this
    ''' before GetNextTSProperty: the cursor starts at 0 and GetNext advances it before reading, so
    ''' starting with GetNext skips item 0.
    ''' </summary>
    Public Function GetFirstTSProperty() As GTSProperty

        CurrentTSProperty = 0
        If CurrentTSProperty < GetNumberOfTSProperty() Then
            Return mcolTSPropertys(CurrentTSProperty)
        End If

        Return Nothing

    End Function

    Public Function GetNextTSProperty() As GTSProperty

        ' Advances before reading; once past the end it returns Nothing, and further calls keep
        ' returning Nothing.
        CurrentTSProperty = CurrentTSProperty + 1
        If CurrentTSProperty < GetNumberOfTSProperty() Then
            Return mcolTSPropertys(CurrentTSProperty)
        End If

        Return Nothing

    End Function

    Public Function GetNumberOfTSProperty() As Integer
        Return mcolTSPropertys.Count
    End Function
    '==========================================================
    Public Sub AddWhitelistRecord(ByVal WhitelistRecord As GWhiteListRecord)
        mcolWhitelistRecords.Add(WhitelistRecord)
    End Sub

    ''' <summary>
    ''' Same cursor pattern as the TSProperty methods, applied to the whitelist records.
    ''' </summary>
    Public Function GetFirstWhitelistRecord() As GWhiteListRecord

        CurrentWhitelistRecord = 0
        If CurrentWhitelistRecord < GetNumberOfWhitelistRecord() Then
            Return mcolWhitelistRecords(CurrentWhitelistRecord)
        End If

        Return Nothing

    End Function

    Public Function GetNextWhitelistRecord() As GWhiteListRecord

        CurrentWhitelistRecord = CurrentWhitelistRecord + 1
        If CurrentWhitelistRecord < GetNumberOfWhitelistRecord() Then
            Return mcolWhitelistRecords(CurrentWhitelistRecord)
        End If

        Return Nothing

    End Function

    Public Function GetNumberOfWhitelistRecord() As Integer
        Return mcolWhitelistRecords.Count
    End Function
    '======================================================
    Public Sub AddBlacklistRecord(ByVal BlacklistRecord As GBlackListRecord)
        mcolBlacklistRecords.Add(BlacklistRecord)
    End Sub

    ''' <summary>
    ''' Same cursor pattern as the TSProperty methods, applied to the blacklist records.
    ''' </summary>
    Public Function GetFirstBlacklistRecord() As GBlackListRecord

        CurrentBlacklistRecord = 0
        If CurrentBlacklistRecord < GetNumberOfBlacklistRecord() Then
            Return mcolBlacklistRecords(CurrentBlacklistRecord)
        End If

        Return Nothing

    End Function

    Public Function GetNextBlacklistRecord() As GBlackListRecord

        CurrentBlacklistRecord = CurrentBlacklistRecord + 1
        If CurrentBlacklistRecord < GetNumberOfBlacklistRecord() Then
            Return mcolBlacklistRecords(CurrentBlacklistRecord)
        End If

        Return Nothing

    End Function

    Public Function GetNumberOfBlacklistRecord() As Integer
        Return mcolBlacklistRecords.Count
    End Function

    ''' <summary>
    ''' Builds the Error node; returns Nothing if the type is not one of the three mapped values,
    ''' the number is None, or any add fails.
    ''' </summary>
    Public Function ConvertToXMLNode() As GBXMLNode

        Dim bAddedOK As Boolean
        Dim XMLError As GBXMLNode
        Dim XMLAttr As GBXMLNode
        Dim XMLChild As GBXMLNode

        XMLError = New GBXMLNode
        XMLError.Name = NodeName

        bAddedOK = True
        XMLAttr = New GBXMLNode
        XMLAttr.Name = AttrNameType
        ' Severity is written as a one-letter code: Critical as S, Error as E, Warning as W; any
        ' other value fails the conversion.
        Select Case TType
            Case EACHS2ErrorType.EACHS2ETCritical
                XMLAttr.Value = "S"
            Case EACHS2ErrorType.EACHS2ETError
                XMLAttr.Value = "E"
            Case EACHS2ErrorType.EACHS2ETWarning
                XMLAttr.Value = "W"
            Case Else
                bAddedOK = False
        End Select
        If bAddedOK Then bAddedOK = XMLError.AddAttribute(XMLAttr)

        If bAddedOK Then
            ' The Number child is built even when the number is None, but it is added, and the
            ' conversion continues, only when the number is set.
            bAddedOK = Number <> EACHS2ErrorNumber.EACHS2ENNone
            XMLChild = New GBXMLNode
            XMLChild.Name = NodeNameNumber
            XMLChild.Value = CStr(Number)
            If bAddedOK Then bAddedOK = XMLError.AddChild(XMLChild)
        End If

        If bAddedOK Then
            XMLChild = New GBXMLNode
            XMLChild.Name = NodeNameDescription
            ' Description is always written, already trimmed by the property, and may be empty.
            XMLChild.Value = Description
            bAddedOK = XMLError.AddChild(XMLChild)
        End If

        If bAddedOK Then
            For Each TSProperty As GTSProperty In mcolTSPropertys
                XMLChild = TSProperty.ConvertToXMLNode
                ' A record that converts to Nothing is skipped; only a failed AddChild stops the
                ' loop. Output order is all TSProperty records, then whitelist, then blacklist.
                If Not XMLChild Is Nothing Then bAddedOK = XMLError.AddChild(XMLChild)
                If Not bAddedOK Then Exit For
            Next
        End If

        If bAddedOK Then
            For Each WLRecord As GWhiteListRecord In mcolWhitelistRecords
                XMLChild = WLRecord.ConvertToXMLNode
                If Not XMLChild Is Nothing Then bAddedOK = XMLError.AddChild(XMLChild)
                If Not bAddedOK Then Exit For
            Next
        End If

        If bAddedOK Then
            For Each BLRecord As GBlackListRecord In mcolBlacklistRecords
                XMLChild = BLRecord.ConvertToXMLNode
                If Not XMLChild Is Nothing Then bAddedOK = XMLError.AddChild(XMLChild)
                If Not bAddedOK Then Exit For
            Next
        End If

        If Not bAddedOK Then XMLError = Nothing

        Return XMLError

    End Function

    ''' <summary>
    ''' Parses an Error node into this object. Type and Number are required; Description is
    ''' optional. Parsed records are appended to the existing lists, so reading twice into the same
    ''' object duplicates them.
    ''' </summary>
    Public Function ConvertFromXMLNode(ByRef XMLHSHData As GBXMLNode) As Boolean

        Dim bReadOK As Boolean
        Dim XMLChild As GBXMLNode
        Dim XMLAttr As GBXMLNode

        bReadOK = Not XMLHSHData Is Nothing
        If bReadOK Then bReadOK = XMLHSHData.Name = NodeName

        If bReadOK Then
            XMLAttr = XMLHSHData.GetAttribute(AttrNameType)
            bReadOK = Not XMLAttr Is Nothing
            If bReadOK Then
                Select Case XMLAttr.Value
                    Case "S"
                        TType = EACHS2ErrorType.EACHS2ETCritical
                    Case "E"
                        TType = EACHS2ErrorType.EACHS2ETError
                    Case "W"
                        TType = EACHS2ErrorType.EACHS2ETWarning
                    Case Else
                        bReadOK = False
                End Select
            End If
        End If

        If bReadOK Then
            XMLChild = XMLHSHData.GetChildFromName(NodeNameNumber)
            bReadOK = Not XMLChild Is Nothing
            ' Any integer is accepted and cast to the enum without a check against its defined
            ' members.
            If bReadOK Then Number = CType(CInt(XMLChild.Value), EACHS2ErrorNumber)
        End If

        If bReadOK Then
            XMLChild = XMLHSHData.GetChildFromName(NodeNameDescription)
            If Not XMLChild Is Nothing Then Description = XMLChild.Value
        End If

        If bReadOK Then
            ' Each pass restarts the node's child cursor with GetFirstChild and picks out one
            ' element name, so children may appear in any order. The first record that fails to
            ' parse ends its pass and skips the remaining passes.
            XMLChild = XMLHSHData.GetFirstChild
            While Not XMLChild Is Nothing
                If XMLChild.Name = NodeNameTSProperty Then
                    Dim TSProperty As GTSProperty = New GTSProperty
                    bReadOK = TSProperty.ConvertFromXMLNode(XMLChild)
                    If Not bReadOK Then Exit While
                    AddTSProperty(TSProperty)
                End If
                XMLChild = XMLHSHData.GetNextChild
            End While
        End If

        If bReadOK Then
            XMLChild = XMLHSHData.GetFirstChild
            While Not XMLChild Is Nothing
                If XMLChild.Name = NodeNameWhitelistRecord Then
                    Dim WLRecord As GWhiteListRecord = New GWhiteListRecord
                    bReadOK = WLRecord.ConvertFromXMLNode(XMLChild)
                    If Not bReadOK Then Exit While
                    AddWhitelistRecord(WLRecord)
                End If
                XMLChild = XMLHSHData.GetNextChild
            End While
        End If

        If bReadOK Then
            XMLChild = XMLHSHData.GetFirstChild
            While Not XMLChild Is Nothing
                If XMLChild.Name = NodeNameBlacklistRecord Then
                    Dim BLRecord As GBlackListRecord = New GBlackListRecord
                    bReadOK = BLRecord.ConvertFromXMLNode(XMLChild)
                    If Not bReadOK Then Exit While
                    AddBlacklistRecord(BLRecord)
                End If
                XMLChild = XMLHSHData.GetNextChild
            End While
        End If

        ConvertFromXMLNode = bReadOK

    End Function

End Class
