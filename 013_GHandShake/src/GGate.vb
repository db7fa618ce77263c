' Holds a gate name and converts it to and from a Gate node with a single Name attribute. The name
' starts empty, and an empty name makes ConvertToXMLNode return Nothing, so set a name before
' writing.
Imports GBasic

Public Class GGate

    Private Const NodeName As String = "Gate"

    Private Const AttrNameName As String = "Name"

    Private mvarName As String

    Public Property Name() As String
        Get
            Name = mvarName
        End Get
        Set(ByVal Value As String)
            mvarName = Value
        End Set
    End Property

    Public Function ConvertToXMLNode() As GBXMLNode

        Dim bAddedOK As Boolean
        Dim XMLGate As GBXMLNode
        Dim XMLAttr As GBXMLNode

        XMLGate = New GBXMLNode
        XMLGate.Name = NodeName

        ' An empty name yields Nothing rather than a node without the attribute.
        bAddedOK = Name <> ""
        If bAddedOK Then
            XMLAttr = New GBXMLNode
            XMLAttr.Name = AttrNameName
            XMLAttr.Value = Name
            bAddedOK = XMLGate.AddAttribute(XMLAttr)
        End If

        If Not bAddedOK Then XMLGate = Nothing

        Return XMLGate

    End Function

    Public Function ConvertFromXMLNode(ByRef XMLGate As GBXMLNode) As Boolean

        Dim bReadOK As Boolean
        Dim XMLAttr As GBXMLNode

        bReadOK = Not XMLGate Is Nothing
        If bReadOK Then bReadOK = XMLGate.Name = NodeName

        If bReadOK Then
            ' Walks the attributes with the node's first/next cursor until it finds one named
            ' Name. If the loop runs out, XMLAttr is Nothing and the read fails.
            XMLAttr = XMLGate.GetFirstAttribute
            While Not XMLAttr Is Nothing
                If XMLAttr.Name = AttrNameName Then Exit While
                XMLAttr = XMLGate.GetNextAttribute
            End While
            bReadOK = Not XMLAttr Is Nothing
            If bReadOK Then Name = XMLAttr.Value
        End If

        ConvertFromXMLNode = bReadOK

    End Function

    '--------------------------------------------------------------------------------
    ' class, constructor part
    '--------------------------------------------------------------------------------
    Private Sub Class_Initialize_Renamed()
        Name = ""
    End Sub
    Public Sub New()
        Class_Initialize_Renamed()
    End Sub

End Class
