' Holds a purchased day count and a used day count and converts them to and from a Days node that
' carries both as attributes. Both start at -1, which is written out like any other number. When
' reading, a count stays unchanged if its attribute is missing.
Imports GBasic

Public Class GDays

    Private Const NodeName As String = "Days"

    Private Const AttrNamePurchased As String = "Purchased"
    Private Const AttrNameUsed As String = "Used"

    Private mvarPurchased As Integer
    Private mvarUsed As Integer

    Public Property Purchased() As Integer
        Get
            Purchased = mvarPurchased
        End Get
        Set(ByVal Value As Integer)
            mvarPurchased = Value
        End Set
    End Property

    Public Property Used() As Integer
        Get
            Used = mvarUsed
        End Get
        Set(ByVal Value As Integer)
            mvarUsed = Value
        End Set
    End Property

    Public Function ConvertToXMLNode() As GBXMLNode

        Dim bAddedOK As Boolean
        Dim XMLDays As GBXMLNode
        Dim XMLAttr As GBXMLNode

        XMLDays = New GBXMLNode
        XMLDays.Name = NodeName

        XMLAttr = New GBXMLNode
        XMLAttr.Name = AttrNamePurchased
        XMLAttr.Value = Purchased.ToString
        ' Both attributes are always written; the node becomes Nothing only if AddAttribute
        ' reports failure.
        bAddedOK = XMLDays.AddAttribute(XMLAttr)

        If bAddedOK Then
            XMLAttr = New GBXMLNode
            XMLAttr.Name = AttrNameUsed
            XMLAttr.Value = Used.ToString
            bAddedOK = XMLDays.AddAttribute(XMLAttr)
        End If

        If Not bAddedOK Then XMLDays = Nothing

        Return XMLDays

    End Function

    Public Function ConvertFromXMLNode(ByVal XMLDays As GBXMLNode) As Boolean

        Dim XMLAttr As GBXMLNode
        Dim bReadOK As Boolean

        bReadOK = Not XMLDays Is Nothing
        ' Only a null node or a wrong node name returns False; absent attributes are skipped, e.g.
        ' a node with only Used="3" leaves Purchased at -1. Non-numeric text makes CInt raise.
        If bReadOK Then bReadOK = XMLDays.Name = NodeName

        If bReadOK Then
            XMLAttr = XMLDays.GetAttribute(AttrNamePurchased)
            If Not XMLAttr Is Nothing Then Purchased = CInt(XMLAttr.Value)
        End If

        If bReadOK Then
            XMLAttr = XMLDays.GetAttribute(AttrNameUsed)
            If Not XMLAttr Is Nothing Then Used = CInt(XMLAttr.Value)
        End If

        ConvertFromXMLNode = bReadOK

    End Function

    '--------------------------------------------------------------------------------
    ' class, constructor part
    '--------------------------------------------------------------------------------
    Private Sub Class_Initialize_Renamed()

        mvarPurchased = -1
        mvarUsed = -1

    End Sub

    Public Sub New()
        Class_Initialize_Renamed()
    End Sub

End Class
