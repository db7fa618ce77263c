Imports GBasic

''' <summary>
''' Checkpoint of a transaction, identified only by its name; a checkpoint with an empty name is
''' not written.
''' </summary>
Public Class GCheckPoint

    Private Const NodeName As String = "Checkpoint"

    Private Const AttrNameName As String = "Name"

    Private mvarName As String = ""

    Public Property Name() As String
        Get
            Name = mvarName
        End Get
        Set(ByVal Value As String)
            mvarName = Value
        End Set
    End Property

    ''' <summary>
    ''' Same shape as the area node: a "Checkpoint" element holding just the Name attribute. An
    ''' empty name, or an attribute that AddAttribute refuses, yields Nothing instead of a node.
    ''' </summary>
    Public Function ConvertToXMLNode() As GBXMLNode

        Dim XMLCheckpoint As New GBXMLNode
        XMLCheckpoint.Name = NodeName

        If Name = "" OrElse Not XMLCheckpoint.AddAttribute(New GBXMLNode With {.Name = AttrNameName, .Value = Name}) Then Return Nothing
        Return XMLCheckpoint

    End Function

    ''' <summary>
    ''' The element must be named exactly "Checkpoint" and carry a Name attribute, and anything else
    ''' it holds is skipped. Name changes only on a True return.
    ''' </summary>
    Public Function ConvertFromXMLNode(ByRef XMLCheckpoint As GBXMLNode) As Boolean

        Dim XMLAttr As GBXMLNode

        If XMLCheckpoint Is Nothing OrElse XMLCheckpoint.Name <> NodeName Then Return False
        XMLAttr = XMLCheckpoint.GetAttribute(AttrNameName)
        If XMLAttr Is Nothing Then Return False
        Name = XMLAttr.Value
        Return True

    End Function

End Class
