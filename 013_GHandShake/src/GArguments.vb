Imports GBasic

''' <summary>
''' Arguments of a TSProperty: named values written as Argument children of an "Arguments" node.
''' Without arguments no node is written.
''' </summary>
Public Class GArguments

    Private Const NodeName As String = "Arguments"

    Private Const NodeNameArgument As String = "Argument"
    Private Const AttrNameName As String = "Name"

    Private mcolArguments As New List(Of KeyValuePair(Of String, String))

    Public Sub Add(ByVal Name As String, ByVal Value As String)
        mcolArguments.Add(New KeyValuePair(Of String, String)(Name, Value))
    End Sub

    Public Function ConvertToXMLNode() As GBXMLNode

        Dim XMLArguments As New GBXMLNode
        Dim XMLArgument As GBXMLNode

        If mcolArguments.Count = 0 Then Return Nothing
        XMLArguments.Name = NodeName

        For Each argument As KeyValuePair(Of String, String) In mcolArguments
            XMLArgument = New GBXMLNode With {.Name = NodeNameArgument, .Value = argument.Value}
            If Not XMLArgument.AddAttribute(New GBXMLNode With {.Name = AttrNameName, .Value = argument.Key}) Then Return Nothing
            If Not XMLArguments.AddChild(XMLArgument) Then Return Nothing
        Next

        Return XMLArguments

    End Function

    ''' <summary>
    ''' Arguments are appended to those already held. An Argument without a Name fails the read.
    ''' </summary>
    Public Function ConvertFromXMLNode(ByRef XMLArguments As GBXMLNode) As Boolean

        Dim XMLArgument As GBXMLNode
        Dim XMLAttr As GBXMLNode

        If XMLArguments Is Nothing OrElse XMLArguments.Name <> NodeName Then Return False

        XMLArgument = XMLArguments.GetFirstChild
        Do While XMLArgument IsNot Nothing
            If XMLArgument.Name = NodeNameArgument Then
                XMLAttr = XMLArgument.GetAttribute(AttrNameName)
                If XMLAttr Is Nothing Then Return False
                Add(XMLAttr.Value, XMLArgument.Value)
            End If
            XMLArgument = XMLArguments.GetNextChild
        Loop

        Return True

    End Function

End Class
