Imports GBasic

''' <summary>
''' Area of a transaction, identified only by its name; an area with an empty name is not written.
''' </summary>
Public Class GArea

    Private Const NodeName As String = "Area"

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
    ''' Builds a bare "Area" element whose only content is the Name attribute. Nothing comes back
    ''' both for an empty name and when AddAttribute refuses the attribute.
    ''' </summary>
    Public Function ConvertToXMLNode() As GBXMLNode

        Dim XMLArea As New GBXMLNode
        XMLArea.Name = NodeName

        If Name = "" OrElse Not XMLArea.AddAttribute(New GBXMLNode With {.Name = AttrNameName, .Value = Name}) Then Return Nothing
        Return XMLArea

    End Function

    ''' <summary>
    ''' Only the Name attribute is read; other attributes and children are ignored. On any False
    ''' return Name keeps its previous value.
    ''' </summary>
    Public Function ConvertFromXMLNode(ByRef XMLArea As GBXMLNode) As Boolean

        Dim XMLAttr As GBXMLNode

        If XMLArea Is Nothing OrElse XMLArea.Name <> NodeName Then Return False
        XMLAttr = XMLArea.GetAttribute(AttrNameName)
        If XMLAttr Is Nothing Then Return False
        Name = XMLAttr.Value
        Return True

    End Function

End Class
