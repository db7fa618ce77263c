' Holds a purchased count and a used count, writes them as the Purchased and Used attributes of a
' Time element, and reads them back the same way.
Option Strict Off
Option Explicit On

Imports GBasic
Public Class GTime

    Const NodeName As String = "Time"
    Const AttrNamePurchased As String = "Purchased"
    Const AttrNameUsed As String = "Used"

    ''' <summary>
    ''' Both counts start at -1 through the initializer called from New. A fresh instance, or one
    ''' parsed from a Time element without these attributes, therefore reports -1.
    ''' </summary>
    Dim mvarPurchased As Integer
    Dim mvarUsed As Integer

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

    ''' <summary>
    ''' Both attributes are always written as decimal text, including the -1 defaults; for example
    ''' Purchased 5 and Used 2 give Purchased="5" and Used="2".
    ''' </summary>
    Public Function ConvertToXMLNode() As GBXMLNode
        Dim Res As Boolean
        Dim XMLTime As GBXMLNode
        Dim XMLAttribute As GBXMLNode

        XMLTime = New GBXMLNode
        XMLTime.Name = NodeName

        XMLAttribute = New GBXMLNode
        XMLAttribute.Name = AttrNamePurchased
        XMLAttribute.Value = Purchased.ToString
        Res = XMLTime.AddAttribute(XMLAttribute)
        If Res Then
            XMLAttribute = New GBXMLNode
            XMLAttribute.Name = AttrNameUsed
            XMLAttribute.Value = Used.ToString
            Res = XMLTime.AddAttribute(XMLAttribute)
        End If
        If Not Res Then
            XMLTime = Nothing
        End If

        ConvertToXMLNode = XMLTime
    End Function

    ''' <summary>
    ''' Only the element name is checked, and each attribute is optional and keeps its prior value
    ''' when absent. CInt throws InvalidCastException on non-numeric text instead of the method
    ''' returning False.
    ''' </summary>
    Public Function ConvertFromXMLNode(ByVal XMLTime As GBXMLNode) As Boolean
        Dim GBXXMLAttribute As GBXMLNode
        Dim Res As Boolean

        Res = Not (XMLTime Is Nothing)
        If Res Then
            Res = (XMLTime.Name = NodeName)
        End If
        If Res Then
            GBXXMLAttribute = XMLTime.GetAttribute(AttrNamePurchased)
            If Not GBXXMLAttribute Is Nothing Then
                Purchased = CInt(GBXXMLAttribute.Value)
            End If
        End If

        If Res Then
            GBXXMLAttribute = XMLTime.GetAttribute(AttrNameUsed)
            If Not GBXXMLAttribute Is Nothing Then
                Used = CInt(GBXXMLAttribute.Value)
            End If
        End If

        ConvertFromXMLNode = Res
    End Function

    Private Sub Class_Initialize_Renamed()
        mvarPurchased = -1
        mvarUsed = -1
    End Sub

    Public Sub New()
        Class_Initialize_Renamed()
    End Sub

End Class
