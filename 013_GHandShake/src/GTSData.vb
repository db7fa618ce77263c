' Holds a message body made of one header and four ordered lists (TS properties, whitelist
' records, blacklist records and inquiries) and converts it to and from a GBXMLNode tree named
' TSData. Callers fill it either through the Add methods or through ConvertFromXMLNode. They then
' read it back with the GetFirst/GetNext pairs or serialise it with ConvertToXMLNode. Each list
' has its own integer cursor shared by its GetFirst and GetNext methods, so two loops over the
' same list on one instance disturb each other. Both conversions stop at the first failing child
' and report failure for the whole message.
Option Strict Off
Option Explicit On

Imports System.Collections.Generic
Imports GBasic
Public Class GTSData

    ''' <summary>
    ''' Element names used for the root and for matching children by name when parsing; changing one
    ''' breaks round-tripping with XML produced by the other side.
    ''' </summary>
    Const NodeName As String = "TSData"
    Const NodeNameHeader As String = "Header"
    Const NodeNameTSProperty As String = "TSProperty"
    Const NodeNameWhitelistRecord As String = "WhitelistRecord"
    Const NodeNameBlacklistRecord As String = "BlacklistRecord"
    Const NodeNameInquiry As String = "Inquiry"

    ''' <summary>
    ''' Created in New and replaced only through the Header setter; both conversion methods call
    ''' into it directly, so it must not be set to Nothing.
    ''' </summary>
    Dim mvarHeader As GHeader
    Dim mcolTSPropertys As System.Collections.Generic.List(Of GTSProperty)
    Dim mcolWhitelistRecords As System.Collections.Generic.List(Of GWhiteListRecord)
    Dim mcolBlacklistRecords As System.Collections.Generic.List(Of GBlackListRecord)
    Dim mcolInquirys As System.Collections.Generic.List(Of GInquiry)


    ''' <summary>
    ''' Zero-based read positions for the GetFirst/GetNext pairs; each field starts at 0, so calling
    ''' a GetNext method before its GetFirst returns index 1 and skips the first item.
    ''' </summary>
    Private CurrentTSProperty As Integer
    Private CurrentWhitelistRecord As Integer
    Private CurrentBlacklistRecord As Integer
    Private CurrentInquiry As Integer

    Public Sub New()
        mvarHeader = New GHeader
        mcolTSPropertys = New System.Collections.Generic.List(Of GTSProperty)
        mcolWhitelistRecords = New System.Collections.Generic.List(Of GWhiteListRecord)
        mcolBlacklistRecords = New System.Collections.Generic.List(Of GBlackListRecord)
        mcolInquirys = New System.Collections.Generic.List(Of GInquiry)
    End Sub


    ''' <summary>
    ''' Picks a one-line summary by priority: a count when TS properties exist, otherwise the text
    ''' of the first whitelist, blacklist or inquiry item, in that order. With all four lists empty
    ''' it returns the type name. For example, one property and three inquiries give "TSProperty
    ''' count=1" and the inquiries are not mentioned.
    ''' </summary>
    Public Overrides Function toString() As String
        If mcolTSPropertys IsNot Nothing AndAlso mcolTSPropertys.Count > 0 Then
            Return String.Format("TSProperty count={0}", mcolTSPropertys.Count)
        ElseIf mcolWhitelistRecords IsNot Nothing AndAlso mcolWhitelistRecords.Count > 0 Then
            Return mcolWhitelistRecords(0).toString
        ElseIf mcolBlacklistRecords IsNot Nothing AndAlso mcolBlacklistRecords.Count > 0 Then
            Return mcolBlacklistRecords(0).toString
        ElseIf mcolInquirys IsNot Nothing AndAlso mcolInquirys.Count > 0 Then
            Return mcolInquirys(0).toString
        End If
        Return MyBase.GetType.ToString
    End Function

    ''' <summary>
    ''' Linear scan that returns at the first inquiry whose type is ticket usage; an empty list
    ''' gives False.
    ''' </summary>
    Public ReadOnly Property ContainsTicketUsageInquiry() As Boolean
        Get
            For Each TInquiry As GInquiry In mcolInquirys
                If TInquiry.TType = GGlobal.EACHS2InquiryType.EACHS2ITTicketUsage Then
                    Return True
                End If
            Next
            Return False
        End Get
    End Property

    Public Property Header() As GHeader
        Get
            Header = mvarHeader
        End Get
        Set(ByVal Value As GHeader)
            mvarHeader = Value
        End Set
    End Property

    Public Sub AddTSProperty(ByVal TSProperty As GTSProperty)
        mcolTSPropertys.Add(TSProperty)
    End Sub

    ''' <summary>
    ''' Resets the property cursor to 0 and returns the first item, or Nothing when the list is
    ''' empty.
    ''' </summary>
    Public Function GetFirstTSProperty() As GTSProperty
        CurrentTSProperty = 0
        If CurrentTSProperty < GetNumberOfTSProperty() Then
            GetFirstTSProperty = Me.mcolTSPropertys.Item(CurrentTSProperty)
        Else
            GetFirstTSProperty = Nothing
        End If
    End Function

    ''' <summary>
    ''' Advances the cursor and returns the item there, or Nothing once past the end. With two
    ''' properties, GetFirst gives index 0 and GetNext gives index 1. The next GetNext moves to 2
    ''' and returns Nothing, and further calls keep counting up and returning Nothing until GetFirst
    ''' resets the cursor.
    ''' </summary>
    Public Function GetNextTSProperty() As GTSProperty
        CurrentTSProperty = CurrentTSProperty + 1
        If CurrentTSProperty < GetNumberOfTSProperty() Then
            GetNextTSProperty = mcolTSPropertys.Item(CurrentTSProperty)
        Else
            GetNextTSProperty = Nothing
        End If
    End Function

    Public Function GetNumberOfTSProperty() As Integer
        GetNumberOfTSProperty = mcolTSPropertys.Count
    End Function

    Public Sub AddWhitelistRecord(ByVal WhitelistRecord As GWhiteListRecord)
        mcolWhitelistRecords.Add(WhitelistRecord)
    End Sub

    ''' <summary>
    ''' Same cursor scheme as the TS property pair, using the whitelist cursor only.
    ''' </summary>
    Public Function GetFirstWhitelistRecord() As GWhiteListRecord
        CurrentWhitelistRecord = 0
        If CurrentWhitelistRecord < GetNumberOfWhitelistRecord() Then
            GetFirstWhitelistRecord = Me.mcolWhitelistRecords.Item(CurrentWhitelistRecord)
        Else
            GetFirstWhitelistRecord = Nothing
        End If
    End Function

    Public Function GetNextWhitelistRecord() As GWhiteListRecord
        CurrentWhitelistRecord = CurrentWhitelistRecord + 1
        If CurrentWhitelistRecord < GetNumberOfWhitelistRecord() Then
            GetNextWhitelistRecord = mcolWhitelistRecords.Item(CurrentWhitelistRecord)
        Else
            GetNextWhitelistRecord = Nothing
        End If
    End Function

    Public Function GetNumberOfWhitelistRecord() As Integer
        GetNumberOfWhitelistRecord = mcolWhitelistRecords.Count
    End Function

    Public Sub AddBlacklistRecord(ByVal BlacklistRecord As GBlackListRecord)
        mcolBlacklistRecords.Add(BlacklistRecord)
    End Sub

    ''' <summary>
    ''' Same cursor scheme, using the blacklist cursor only.
    ''' </summary>
    Public Function GetFirstBlacklistRecord() As GBlackListRecord
        CurrentBlacklistRecord = 0
        If CurrentBlacklistRecord < GetNumberOfBlacklistRecord() Then
            GetFirstBlacklistRecord = Me.mcolBlacklistRecords.Item(CurrentBlacklistRecord)
        Else
            GetFirstBlacklistRecord = Nothing
        End If
    End Function

    Public Function GetNextBlacklistRecord() As GBlackListRecord
        CurrentBlacklistRecord = CurrentBlacklistRecord + 1
        If CurrentBlacklistRecord < GetNumberOfBlacklistRecord() Then
            GetNextBlacklistRecord = mcolBlacklistRecords.Item(CurrentBlacklistRecord)
        Else
            GetNextBlacklistRecord = Nothing
        End If
    End Function

    Public Function GetNumberOfBlacklistRecord() As Integer
        GetNumberOfBlacklistRecord = mcolBlacklistRecords.Count
    End Function

    Public Sub AddInquiry(ByVal Inquiry As GInquiry)
        mcolInquirys.Add(Inquiry)
    End Sub

    ''' <summary>
    ''' Same cursor scheme, using the inquiry cursor only.
    ''' </summary>
    Public Function GetFirstInquiry() As GInquiry
        CurrentInquiry = 0
        If CurrentInquiry < GetNumberOfInquiry() Then
            GetFirstInquiry = mcolInquirys.Item(CurrentInquiry)
        Else
            GetFirstInquiry = Nothing
        End If
    End Function

    Public Function GetNextInquiry() As GInquiry
        CurrentInquiry = CurrentInquiry + 1
        If CurrentInquiry < GetNumberOfInquiry() Then
            GetNextInquiry = mcolInquirys.Item(CurrentInquiry)
        Else
            GetNextInquiry = Nothing
        End If
    End Function

    Public Function GetNumberOfInquiry() As Integer
        GetNumberOfInquiry = mcolInquirys.Count
    End Function

    ''' <summary>
    ''' Builds the TSData element with the header first, then all properties, whitelist records,
    ''' blacklist records and inquiries. The groups always appear in that fixed order, whatever
    ''' order items were added across lists. A failed AddChild, or a property, blacklist record or
    ''' inquiry that yields Nothing, aborts the build.
    ''' </summary>
    Public Function ConvertToXMLNode() As GBXMLNode
        Dim Res As Boolean
        Dim XMLTSData As GBXMLNode
        Dim XMLNode As GBXMLNode
        Dim TSProperty As GTSProperty
        Dim WhitelistRecord As GWhiteListRecord
        Dim BlacklistRecord As GBlackListRecord
        Dim Inquiry As GInquiry

        XMLTSData = New GBXMLNode
        XMLTSData.Name = NodeName

        XMLNode = Header.ConvertToXMLNode()
        Res = XMLTSData.AddChild(XMLNode)

        If Res Then
            For Each TSProperty In mcolTSPropertys
                XMLNode = TSProperty.ConvertToXMLNode()
                Res = (Not XMLNode Is Nothing)
                If Res Then
                    Res = XMLTSData.AddChild(XMLNode)
                End If
                If Not Res Then
                    Exit For
                End If
            Next
        End If

        If Res Then
            ' Unlike the other three loops, a whitelist record that yields Nothing is skipped and
            ' the conversion continues.
            For Each WhitelistRecord In mcolWhitelistRecords
                XMLNode = WhitelistRecord.ConvertToXMLNode()
                If Not XMLNode Is Nothing Then
                    Res = XMLTSData.AddChild(XMLNode)
                End If
                If Not Res Then
                    Exit For
                End If
            Next
        End If

        If Res Then
            For Each BlacklistRecord In mcolBlacklistRecords
                XMLNode = BlacklistRecord.ConvertToXMLNode()
                Res = (Not XMLNode Is Nothing)
                If Res Then
                    Res = XMLTSData.AddChild(XMLNode)
                End If
                If Not Res Then
                    Exit For
                End If
            Next
        End If

        If Res Then
            For Each Inquiry In mcolInquirys
                XMLNode = Inquiry.ConvertToXMLNode()
                Res = (Not XMLNode Is Nothing)
                If Res Then
                    Res = XMLTSData.AddChild(XMLNode)
                End If
                If Not Res Then
                    Exit For
                End If
            Next
        End If

        ' Callers receive either a complete node or Nothing, never a half-built tree.
        If Not Res Then
            XMLTSData = Nothing
        End If

        ConvertToXMLNode = XMLTSData
    End Function

    ''' <summary>
    ''' Requires a node named TSData with a Header child that the header object accepts. Each of the
    ''' four loops walks all children again through the node's child cursor and keeps only the
    ''' matching name. Items therefore come out grouped by kind but keep their relative order within
    ''' each kind. Parsed items are appended to whatever the lists already hold, since nothing is
    ''' cleared first. A failing child makes the method return False, keeping items added before it
    ''' and skipping the remaining groups.
    ''' </summary>
    Public Function ConvertFromXMLNode(ByRef XMLTSData As GBXMLNode) As Boolean
        Dim Res As Boolean
        Dim TSProperty As GTSProperty
        Dim WhitelistRecord As GWhiteListRecord
        Dim BlacklistRecord As GBlackListRecord
        Dim Inquiry As GInquiry
        Dim GBXXMLNode As GBXMLNode

        Res = Not (XMLTSData Is Nothing)
        If Res Then
            Res = (XMLTSData.Name = NodeName)
        End If

        If Res Then
            ' The header is looked up by name, so its position among the children does not matter.
            GBXXMLNode = XMLTSData.GetChildFromName(NodeNameHeader)
            Res = Not (GBXXMLNode Is Nothing)
            If Res Then
                Res = Header.ConvertFromXMLNode(GBXXMLNode)
            End If
        End If

        If Res Then
            GBXXMLNode = XMLTSData.GetFirstChild
            ' Children with any other name, including Header, are passed over here and either
            ' picked up by a later loop or ignored.
            Do While Not GBXXMLNode Is Nothing
                If GBXXMLNode.Name = NodeNameTSProperty Then
                    TSProperty = New GTSProperty
                    Res = TSProperty.ConvertFromXMLNode(GBXXMLNode)
                    If Not Res Then Exit Do
                    AddTSProperty(TSProperty)
                End If
                GBXXMLNode = XMLTSData.GetNextChild
            Loop
        End If

        If Res Then
            GBXXMLNode = XMLTSData.GetFirstChild
            Do While Not GBXXMLNode Is Nothing
                If GBXXMLNode.Name = NodeNameWhitelistRecord Then
                    WhitelistRecord = New GWhiteListRecord
                    Res = WhitelistRecord.ConvertFromXMLNode(GBXXMLNode)
                    If Not Res Then Exit Do
                    AddWhitelistRecord(WhitelistRecord)
                End If
                GBXXMLNode = XMLTSData.GetNextChild
            Loop
        End If

        If Res Then
            GBXXMLNode = XMLTSData.GetFirstChild
            Do While Not GBXXMLNode Is Nothing
                If GBXXMLNode.Name = NodeNameBlacklistRecord Then
                    BlacklistRecord = New GBlackListRecord
                    Res = BlacklistRecord.ConvertFromXMLNode(GBXXMLNode)
                    If Not Res Then Exit Do
                    AddBlacklistRecord(BlacklistRecord)
                End If
                GBXXMLNode = XMLTSData.GetNextChild
            Loop
        End If

        If Res Then
            GBXXMLNode = XMLTSData.GetFirstChild
            Do While Not GBXXMLNode Is Nothing
                If GBXXMLNode.Name = NodeNameInquiry Then
                    Inquiry = New GInquiry
                    Res = Inquiry.ConvertFromXMLNode(GBXXMLNode)
                    If Not Res Then Exit Do
                    AddInquiry(Inquiry)
                End If
                GBXXMLNode = XMLTSData.GetNextChild
            Loop
        End If

        ConvertFromXMLNode = Res
    End Function

End Class
